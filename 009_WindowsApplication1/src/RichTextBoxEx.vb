Imports System.Drawing.Printing

''' <summary>
''' A RichTextBox that lays its text out on printed pages. FormatRange draws the lines from charFrom
''' on with the page's Graphics inside its margins, each line in the font and alignment of its first
''' character, and returns the index of the first character that did not fit on the page.
''' </summary>
Public Class RichTextBoxEx
    Inherits RichTextBox

    Public Function FormatRange(ByVal measureOnly As Boolean, ByVal e As PrintPageEventArgs, ByVal charFrom As Integer, ByVal charTo As Integer) As Integer
        Dim area As Rectangle = e.MarginBounds
        Dim allText As String = Text
        Dim y As Single = area.Top
        Dim lineStart As Integer = charFrom

        While lineStart < charTo
            Dim lineEnd As Integer = allText.IndexOf(vbLf, lineStart)
            If lineEnd < 0 OrElse lineEnd > charTo Then lineEnd = charTo
            Dim line As String = allText.Substring(lineStart, lineEnd - lineStart).TrimEnd(ControlChars.Cr)

            [Select](lineStart, 1)
            Dim lineFont As Font = If(SelectionFont, Font)
            Dim format As New StringFormat()
            If SelectionAlignment = HorizontalAlignment.Center Then format.Alignment = StringAlignment.Center
            If SelectionAlignment = HorizontalAlignment.Right Then format.Alignment = StringAlignment.Far
            Dim height As Single = Math.Max(lineFont.GetHeight(e.Graphics), e.Graphics.MeasureString(line, lineFont, area.Width, format).Height)

            ' A line that does not fit starts the next page; the first line of a page is always drawn.
            If y + height > area.Bottom AndAlso y > area.Top Then Exit While
            If Not measureOnly Then
                e.Graphics.DrawString(line, lineFont, Brushes.Black, New RectangleF(area.Left, y, area.Width, height), format)
            End If
            y += height
            lineStart = lineEnd + 1
        End While

        Return Math.Min(lineStart, charTo)
    End Function

    ''' <summary>
    ''' Ends a print job. The layout keeps nothing between pages, so there is nothing to release.
    ''' </summary>
    Public Sub FormatRangeDone()
    End Sub

End Class
