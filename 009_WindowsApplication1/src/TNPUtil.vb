Imports System.Globalization
Imports System.IO

''' <summary>
''' Small helpers the forms call for files, waiting and numbers.
''' </summary>
Module TNPUtil

    Public Function FileExists(ByVal fileName As String) As Boolean
        Return File.Exists(fileName)
    End Function

    ''' <summary>
    ''' Lets the form handle its pending messages (repaints, Stop clicks) during a long operation.
    ''' </summary>
    Public Sub DoEvents()
        Application.DoEvents()
    End Sub

    Public Sub Sleep(ByVal milliseconds As Integer)
        Threading.Thread.Sleep(milliseconds)
    End Sub

    ''' <summary>
    ''' Digits after the decimal point of value as written in its shortest form: 1.25 gives 2,
    ''' 3 and 3.0 give 0.
    ''' </summary>
    Public Function NumberOfDecimalPlaces(ByVal value As Double) As Integer
        Dim text As String = value.ToString("0.###############", CultureInfo.InvariantCulture)
        Dim point As Integer = text.IndexOf(".")
        If point < 0 Then Return 0
        Return text.Length - point - 1
    End Function

End Module
