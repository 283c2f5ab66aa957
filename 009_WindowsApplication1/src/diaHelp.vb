''' <summary>
''' Help for one tab of the main window: "ConfigHelp", "NumericHelp" or "GraphicHelp".
''' </summary>
Public Class diaHelp

    ''' <summary>
    ''' topic picks both the window title and the help text, and callers pass one of the three names
    ''' in the class summary.
    ''' </summary>
    Public Sub New(ByVal topic As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Matching is exact and case-sensitive, so any other string, "confighelp" for example,
        ' matches no Case and leaves Text and txtHelp.Text as InitializeComponent set them.
        Select Case topic
            Case "ConfigHelp"
                Text = "Help - Configuration"
                ' Paragraphs are joined into one string with &, each ended by two vbCrLf so a
                ' blank line separates it from the next; the last paragraph has none.
                txtHelp.Text = "Choose a parameter group to list its parameters: name, description, accepted range and the value read from the device." & vbCrLf & vbCrLf &
                    "To change a value, type it in the Value column and press Enter, or pick it from the drop-down list. The value is written to the device and read back, and the status bar tells whether the device took it. A value left without Enter is put back." & vbCrLf & vbCrLf &
                    "Read-only parameters cannot be changed. BR (baud rate) can only be changed while BL is 0. Changing ID, or setting MD above 1, ends the program; start it again to find the device anew. Coefficient changes ask for confirmation first." & vbCrLf & vbCrLf &
                    "File > Save Setup File writes all values to a file named after the serial number; File > Set Up Device From File writes such a file back to the device with that serial number." & vbCrLf & vbCrLf &
                    "Reports > Print/Save Configuration Report lists the coefficients and parameters for saving or printing; Reports > Save IF Diagnostic Report saves the device's IF report as text."
            Case "NumericHelp"
                Text = "Help - Numeric"
                txtHelp.Text = "Start reads pressure, sensor temperature, pressure period and temperature period from the device one after the other, over and over, until Stop is pressed. MET4 devices add air temperature and relative humidity, MET4A devices also fan speed and status." & vbCrLf & vbCrLf &
                    "A value shown in grey is being read. The units follow the device's UN, UM and TU settings on the Configuration tab."
            ' Each Case sets both Text and txtHelp.Text, so the title and the help body always
            ' come from the same topic.
            Case "GraphicHelp"
                Text = "Help - Graphic"
                txtHelp.Text = "Choose what to plot and press Start; readings are plotted until Stop is pressed. Resume goes on with the same plot, Clear empties it." & vbCrLf & vbCrLf &
                    "Options sets the time axis (elapsed time or time of day, its unit, interval and span), data markers and the background colour." & vbCrLf & vbCrLf &
                    "Tick Log data to write each reading with its elapsed time to a text file; untick it to close the file."
        End Select
        ' An empty selection at index 0 puts the caret at the start of the text, so no text is
        ' shown selected when the dialog opens.
        txtHelp.Select(0, 0)

    End Sub

End Class
