Imports System.Globalization

''' <summary>
''' Device settings read before a graph run (from the value table: SU, UN, US, ZI; from the
''' device: TP, TS, CO, GE) that decide what a measurement reply carries besides the value.
''' </summary>
Public Structure ParseData
    Dim SU As String
    Dim UN As String
    Dim US As String
    Dim ZI As String
    Dim TP As String
    Dim TS As String
    Dim CO As String
    Dim GE As String
End Structure

Module MeasurementParser

    ''' <summary>
    ''' The value in a TakeMeasurement result. Depending on the settings in format, a reply may
    ''' carry more than the value asked for, such as a unit label or a second reading; the value
    ''' asked for comes first. For example "14.7012" and "14.7012 psia,25.10" both give
    ''' "14.7012". A result with no number in it is returned trimmed.
    ''' </summary>
    Public Function ParseMeasurementValue(ByVal measurement As String, ByVal format As ParseData) As String
        Dim number As Double

        For Each field As String In measurement.Split(New Char() {","c, " "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If Double.TryParse(field, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                Return field
            End If
        Next
        Return measurement.Trim()
    End Function

End Module
