Imports System
Imports System.IO


Module clsGlobal
    'Application settings
    Public configReportPath As String

    'Device type identifiers
    Public Const DEV_SMT As String = "SMT"
    Public Const DEV_745 As String = "745"
    Public Const DEV_765 As String = "765"
    Public Const DEV_MET4 As String = "MET4"
    Public Const DEV_MET4A As String = "MET4A"
    Public Const DEV_OTHER As String = "OTHER"

    'Hardcoded filepaths; where there is no drive C: (Mono on Linux), the folder is in the user's home folder
    Public ReadOnly DQI_DATA_PATH As String = If(Path.DirectorySeparatorChar = "\"c, "C:\DQI3_Data", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DQI3_Data"))

    'Gets the path and filename of the Access database file
    Public Function GetDatabaseFilename() As String
        ' Returns the full path only when the file exists; a missing file or any error gives "",
        ' so callers must test for an empty string.
        Dim dbPath, foundFilename As String

        Try
            'Get directory location of database file
            dbPath = DatabasePath()

            If TNPUtil.FileExists(dbPath) Then
                foundFilename = dbPath
            Else
                foundFilename = ""
            End If
        Catch ex As Exception
            ' Reported both on screen and in the central log, and execution continues with the
            ' empty result.
            MsgBox("GetDatabaseFilename(): " & ex.Message)
            AppendToErrorLog("GetDatabaseFilename(): " & ex.Message)
            foundFilename = ""
        End Try

        Return foundFilename
    End Function


    'Gets the path and filename where the database file belongs, whether it is there or not
    Public Function DatabasePath() As String
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Prinozo\DQI3\DQI3db.mdb"
    End Function

    'Gets the folder of the executable, ending with a path separator
    Public Function AppPath() As String
        Return Application.StartupPath & IO.Path.DirectorySeparatorChar
    End Function


    'Appends a timedate-stamped line of text to the end of ErrorLog.txt, which is a text file stored in a central location.
    Public Sub AppendToErrorLog(ByVal errorText As String)
        Dim sw As StreamWriter = Nothing

        ' The folder must already exist, because StreamWriter does not create missing directories;
        ' call CreateDQIDataFolderIfNonexistent first. The True argument appends, and a missing
        ' file is created.
        Try
            'Open datalog text file
            sw = New StreamWriter(DQI_DATA_PATH & "\ErrorLog.txt", True)

            'Write new line to text file
            sw.WriteLine(Now.ToString & "  " & errorText)

            sw.Close()
            sw.Dispose()

        Catch ex As Exception
            ' Failures only show a message box rather than calling AppendToErrorLog, so a broken
            ' log cannot recurse.
            MsgBox("Error writing to ErrorLog.txt: " & ex.Message)
            If Not IsNothing(sw) Then
                sw.Close()
                sw.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates the folder that AppendToErrorLog writes into, so it must run before the first log
    ''' write.
    ''' </summary>
    Public Sub CreateDQIDataFolderIfNonexistent()
        'Create DQI3_Data directory if it does not exist. MET4 tool GUID path will be read from LaunchTool.ini in this directory.
        If Not System.IO.Directory.Exists(DQI_DATA_PATH) Then
            System.IO.Directory.CreateDirectory(DQI_DATA_PATH)
        End If
    End Sub

End Module
