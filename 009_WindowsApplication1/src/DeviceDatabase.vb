Imports Mono.Data.Sqlite

''' <summary>
''' Loads command, group and device-type data from the SQLite database file and keeps an editable
''' CommandValues table in it. All callers share one instance through Instance, so DQDatabase and
''' con are shared state.
''' </summary>
Public Class DeviceDatabase

    ' Structure used to store command data from the database.  Note that a command data structure is also 
    ' defined in the class.
    Public Structure DQCommand
        Dim CommandName As String
        Dim CommandDescription As String
        Dim CommandRange As String
        Dim MenuItems As String
        Dim Value As String
    End Structure

    Public Structure DQCommandGroup
        Dim GroupName As String
        Dim Commands As String
        Dim Order As Integer
    End Structure

    ' Structure used to store all command data in memory.
    Public Structure DQData
        ' array of command information
        Dim Commands() As DQCommand
        Dim CommandCount As Integer
    End Structure

    Private con As New SqliteConnection
    Private numCommands As Integer = 0

    ' Create an instance of the main database (contains commands and command ranges).
    Private DQDatabase As DQData

    ' Define supported device types.
    Public Const DEVICE_TYPE_GENERIC As String = "GENERIC"

    ' Use for singleton to control number of class instances.
    Public Shared ReadOnly Instance As New DeviceDatabase

    ''' <summary>
    ''' Private so that Instance is the only object created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Connection string for the SQLite file. SQLite opens the file itself, so the "\" of the
    ''' Windows path are turned into this system's separator.
    ''' </summary>
    Private Shared Function ConnectionString(ByVal databaseFilename As String) As String
        Return "Data Source=" & databaseFilename.Replace("\"c, IO.Path.DirectorySeparatorChar) & ";Version=3;"
    End Function

    ''' <summary>
    ''' Builds the database file from the schema and seed data that ship beside the program
    ''' (DQI3db.sql, found from where the assembly was loaded, also when it runs from a shadow
    ''' copy) when there is no file yet. Returns False if it cannot be built.
    ''' </summary>
    Public Function CreateDatabaseIfNonexistent(ByVal databaseFilename As String) As Boolean
        Dim dbFile As String = databaseFilename.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim script As String = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(DeviceDatabase).Assembly.CodeBase).LocalPath), "DQI3db.sql")

        Try
            If IO.File.Exists(dbFile) Then Return True
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(dbFile))
            Using dbConnection As New SqliteConnection(ConnectionString(databaseFilename))
                dbConnection.Open()
                Using createCommand As New SqliteCommand(IO.File.ReadAllText(script), dbConnection)
                    createCommand.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            MsgBox("CreateDatabaseIfNonexistent(): " & ex.Message)
            clsGlobal.AppendToErrorLog("CreateDatabaseIfNonexistent(): " & ex.Message)
            ' A half-built file would be taken for a good one on the next start.
            If IO.File.Exists(dbFile) Then IO.File.Delete(dbFile)
            Return False
        End Try
    End Function


    Public ReadOnly Property Database() As DQData
        Get
            ' This returns a copy of the structure, but the Commands array inside it is the same
            ' array object, so changes to its elements show through.
            Database = DQDatabase
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Purpose:  This function retrieves all commands, command descriptions, and acceptable
    '           value ranges for the selected or specified unit type in the selected
    '           database.  The results are sorted by command name (ascending order).
    ' Inputs:   DeviceType          (String)        Name of the device type (e.g. DQ3, DQ3SPRB-1, etc.).
    '           FirmwareVersion     (String)        Device firmware version number (e.g. 1.20).
    '           databaseFilename    (String)        Full path name to the command database.
    '           quiet               (Boolean)       True = suppress displayed error messages; false = display msgbox error messages
    ' Outputs:  
    ' Return:   True if successful, false otherwise
    ' Dependencies:
    ' Note:     The command information is isolated from the command value information which 
    '           is stored in the command value database.  This is done to isolate general 
    '           command information from command values.  Many devices use the same LabView
    '           commands with different values.  In this way, a value can be associated with
    '           the same command for different devices or firmware versions of a device.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Function GetCommandDataFromDB(ByVal DeviceType As String, ByVal FirmwareVersion As String, ByVal databaseFilename As String, ByVal quiet As Boolean) As Boolean
        Dim DataDB As New System.Data.DataSet                               ' dataset to hold mdb data
        Dim dbConnection As New SqliteConnection                            ' database access object
        Dim MdbDataAdapter As SqliteDataAdapter                             ' database access object
        Dim sqlcmd As String                                                ' SQL statement
        Dim deviceKey As String                                             ' device type value used in the query
        Dim i As Integer                                                    ' array indexing variable

        Try
            ' Setup database connection.
            dbConnection.ConnectionString = ConnectionString(databaseFilename)
            dbConnection.Open()

            ' Build sql statement to query the command database.
            If DeviceType = DEVICE_TYPE_GENERIC Then
                ' Get everything but filter by device type.
                sqlcmd = "SELECT * FROM Commands WHERE DeviceType = ? ORDER BY Command ASC"
                deviceKey = DeviceType
            Else
                sqlcmd = "SELECT * FROM Commands WHERE DeviceType = ? ORDER BY Command ASC"
                ' Non-generic devices are stored under a combined key, e.g. "DQ3" and "1.20" give
                ' "DQ3_1.20". GENERIC rows use the bare name. Both branches run the same SQL; only
                ' the key differs.
                deviceKey = DeviceType & "_" & FirmwareVersion
            End If

            ' Get the variables from the Database table for the specified device type and store values.
            MdbDataAdapter = New SqliteDataAdapter(sqlcmd, dbConnection)
            MdbDataAdapter.SelectCommand.Parameters.AddWithValue("?", deviceKey)
            MdbDataAdapter.Fill(DataDB, "Commands")

            ' Fill the command array.
            For i = 0 To DataDB.Tables("Commands").Rows.Count - 1
                ' Convert/store the command data from the Commands table.
                ReDim Preserve DQDatabase.Commands(i)

                ' Columns are read by position: column 0 is not read, then 1 is the name, 2 the
                ' description, 3 the range and 4 the menu items. A null in columns 1 to 3 cannot
                ' convert to String; it raises an exception, caught below, and the call returns
                ' False.
                DQDatabase.Commands(i).CommandName = DataDB.Tables("Commands").Rows(i)(1)
                DQDatabase.Commands(i).CommandDescription = DataDB.Tables("Commands").Rows(i)(2)
                DQDatabase.Commands(i).CommandRange = DataDB.Tables("Commands").Rows(i)(3)

                ' MenuItems may be null; if not null, assign value.
                If IsDBNull(DataDB.Tables(0).Rows(i)(4)) Then
                    DQDatabase.Commands(i).MenuItems = ""
                Else
                    DQDatabase.Commands(i).MenuItems = DataDB.Tables("Commands").Rows(i)(4)
                End If
            Next i

            DQDatabase.CommandCount = DataDB.Tables("Commands").Rows.Count

            ' CommandCount is already 0 here, so CommandSupported returns False for every command
            ' after an empty load. The array still holds whatever the previous load left in it.
            If DQDatabase.CommandCount = 0 Then
                If Not quiet Then
                    MsgBox("No information found in database for the specified device.")
                End If
                GetCommandDataFromDB = False
                Exit Function
            End If

            GetCommandDataFromDB = True
        Catch ex As Exception
            ' The quiet flag covers only the no-data message; an exception always shows a message
            ' box.
            MsgBox("GetCommandDataFromDB(): " & ex.Message)
            clsGlobal.AppendToErrorLog("GetCommandDataFromDB(): " & ex.Message)
            GetCommandDataFromDB = False
        Finally
            dbConnection.Close()
        End Try
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Purpose:  This function determines if the device supports an IF module in order to
    '           determine if the IF parameter commands (i.e. IF.1) need to be transmitted
    '           before each "real" command is sent.  IF parameter commands are used to
    '           open a channel on a multiplexer so that the "real" code can be sent through 
    '           the channel.  This function will automatically open dbConnection to the passed-in
    '           location look at the "IFSupported" table, read the row/column value, close
    '           dbConnection to the database.
    ' Inputs:   DeviceType          (String)        Determines type of device
    '           FirmwareVersion     (String)        Device firmware version number
    '           databaseFilename    (String)        Full path name to the command database.
    '           Value               (Boolean)       true = IF commands are required; false = IF commands are not required
    ' Outputs:  
    ' Return:   True if successful, false otherwise
    ' Dependencies:
    ' Note:     
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Function IFSupported(ByVal DeviceType As String, ByVal FirmwareVersion As String, ByVal databaseFilename As String, ByRef Value As Boolean) As Boolean
        Dim DataDB As New System.Data.DataSet                               ' dataset to hold mdb data
        Dim dbConnection As New SqliteConnection                            ' database access object
        Dim MdbDataAdapter As SqliteDataAdapter                             ' database access object
        Dim sqlcmd As String                                                ' SQL statement
        Dim numRecords As Integer                                           ' number of records found

        Try
            ' Setup database connection.
            dbConnection.ConnectionString = ConnectionString(databaseFilename)
            dbConnection.Open()

            ' Build sql statement to query the command database.
            sqlcmd = "SELECT * FROM IFSupported WHERE DeviceType = ?"

            ' Get the variables from the Database table for the specified device type and store values.
            MdbDataAdapter = New SqliteDataAdapter(sqlcmd, dbConnection)
            MdbDataAdapter.SelectCommand.Parameters.AddWithValue("?", DeviceType & "_" & FirmwareVersion)
            MdbDataAdapter.Fill(DataDB, "IFSupported")
            numRecords = DataDB.Tables("IFSupported").Rows.Count

            If numRecords > 0 Then
                ' Only column 1 of the first matching row decides the result. A missing row means
                ' IF commands are not required, and the call still returns True.
                If DataDB.Tables("IFSupported").Rows(0)(1) = True Then
                    Value = True
                Else
                    Value = False
                End If
            Else
                Value = False
            End If

            Return True
        Catch ex As Exception
            MsgBox("IFSupported(): " & ex.Message)
            clsGlobal.AppendToErrorLog("IFSupported(): " & ex.Message)
            Return False
        Finally
            dbConnection.Close()
        End Try
    End Function

    Function GetCommandGroups(ByVal DeviceType As String, ByVal FirmwareVersion As String, ByVal databaseFilename As String, ByVal quiet As Boolean, ByRef cmdGroups() As DQCommandGroup) As Boolean
        Dim DataDB As New System.Data.DataSet                               ' dataset to hold mdb data
        Dim dbConnection As New SqliteConnection                            ' database access object
        Dim MdbDataAdapter As SqliteDataAdapter                             ' database access object
        Dim sqlcmd As String                                                ' SQL statement
        Dim deviceKey As String                                             ' device type value used in the query
        Dim i As Integer, j As Integer                                      ' array indexing variables
        Dim cmdGroupCount As Integer                                        ' number of command groups for a specified unit type
        ' Starts with one element so ReDim Preserve can grow it row by row.
        Dim tempCmdGroups(0) As DQCommandGroup

        ' Default return value.
        GetCommandGroups = False

        Try
            ' Setup database connection.
            dbConnection.ConnectionString = ConnectionString(databaseFilename)
            dbConnection.Open()

            ' Build sql statement to query the command database.
            If DeviceType = DEVICE_TYPE_GENERIC Then
                ' Just get everything; it's sorted on insertion.
                sqlcmd = "SELECT * FROM CommandGroups WHERE DeviceType = ?"
                deviceKey = DeviceType
            Else
                sqlcmd = "SELECT * FROM CommandGroups WHERE DeviceType = ?"
                deviceKey = DeviceType & "_" & FirmwareVersion
            End If

            ' Get the variables from the Database table for the specified device type and store values.
            MdbDataAdapter = New SqliteDataAdapter(sqlcmd, dbConnection)
            MdbDataAdapter.SelectCommand.Parameters.AddWithValue("?", deviceKey)
            MdbDataAdapter.Fill(DataDB, "CommandGroups")
            cmdGroupCount = DataDB.Tables("CommandGroups").Rows.Count

            ' An empty result leaves cmdGroups untouched.
            If cmdGroupCount = 0 Then
                If Not quiet Then
                    MsgBox("No command group information found in database for the specified device.")
                End If
                GetCommandGroups = False
                Exit Function
            End If

            ' Fill the temporary command group array.
            For i = 0 To cmdGroupCount - 1
                ' Convert/store the command group data from the CommandGroups table.
                ReDim Preserve tempCmdGroups(i)

                tempCmdGroups(i).Order = DataDB.Tables("CommandGroups").Rows(i)(1)
                tempCmdGroups(i).GroupName = DataDB.Tables("CommandGroups").Rows(i)(2)
                tempCmdGroups(i).Commands = DataDB.Tables("CommandGroups").Rows(i)(3)
            Next i

            ' Rebuilds the groups in Order sequence 1..N, where N is the row count. For example,
            ' rows with Order 3, 1, 2 come out as slots 0, 1, 2. With a duplicate Order, the first
            ' row wins and the other is dropped. An Order outside 1..N is skipped. A gap before a
            ' later match leaves a default entry in that slot.
            For i = 0 To cmdGroupCount - 1
                For j = 0 To cmdGroupCount - 1
                    If tempCmdGroups(j).Order = i + 1 Then
                        ' cmdGroups ends up sized by the highest Order matched. If no row matches,
                        ' the array passed in is returned unchanged.
                        ReDim Preserve cmdGroups(i)
                        cmdGroups(i).Order = tempCmdGroups(j).Order
                        cmdGroups(i).GroupName = tempCmdGroups(j).GroupName
                        cmdGroups(i).Commands = tempCmdGroups(j).Commands
                        Exit For
                    End If
                Next j
            Next i

            GetCommandGroups = True
            Exit Function
        Catch ex As Exception
            MsgBox("GetCommandGroups(): " & ex.Message)
            clsGlobal.AppendToErrorLog("GetCommandGroups(): " & ex.Message)
            GetCommandGroups = False
            Exit Function
        Finally
            dbConnection.Close()
        End Try
    End Function

    Public Function GetDeviceType(ByVal firmwareVersion As String, ByVal databaseFilename As String, ByRef deviceType As String) As Boolean
        Dim DataDB As New System.Data.DataSet                               ' dataset to hold mdb data
        Dim dbConnection As New SqliteConnection                            ' database access object
        Dim MdbDataAdapter As SqliteDataAdapter                             ' database access object
        Dim sqlcmd As String                                                ' SQL statement

        Try
            ' Setup database connection.
            dbConnection.ConnectionString = ConnectionString(databaseFilename)
            dbConnection.Open()

            ' Query the command values database for command type.
            sqlcmd = "SELECT * FROM DeviceType WHERE FirmwarePrefix = ?"

            ' Get the variables from the Database table for the specified device type and store values.
            MdbDataAdapter = New SqliteDataAdapter(sqlcmd, dbConnection)
            ' Only the first character of the firmware version is matched, e.g. "1.20" looks up
            ' prefix "1". An empty string throws here; the exception is caught and the call
            ' returns False.
            MdbDataAdapter.SelectCommand.Parameters.AddWithValue("?", firmwareVersion.Substring(0, 1))
            MdbDataAdapter.Fill(DataDB, "DeviceType")
            If DataDB.Tables("DeviceType").Rows.Count = 0 Then
                MsgBox("No device information found in database for the specified firmware version.")
                Return False
            End If

            ' If several rows share a prefix, the first row returned decides the device type.
            deviceType = DataDB.Tables("DeviceType").Rows(0)(1)

            MdbDataAdapter.Dispose()
            Return True
        Catch ex As Exception
            MsgBox("GetDeviceType(): " & ex.Message)
            clsGlobal.AppendToErrorLog("GetDeviceType(): " & ex.Message)
            Return False
        Finally
            DataDB.Dispose()
            dbConnection.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Determine if a command is found in the device command database.
    ''' </summary>
    ''' <param name="Command"></param>
    ''' <returns>True if command is supported, otherwise false.</returns>
    ''' <remarks></remarks>
    Public Function CommandSupported(ByVal Command As String) As Boolean
        Dim i As Integer

        ' This is a linear, case-sensitive search over the loaded commands only; it returns False
        ' until GetCommandDataFromDB has filled them.
        For i = 0 To DQDatabase.CommandCount - 1
            If DQDatabase.Commands(i).CommandName = Command Then
                Return True
            End If
        Next i

        Return False
    End Function

    Function AddRecordToCommandValueDatabase(ByVal command As String, ByVal description As String, ByVal value As String) As Boolean
        Dim myOleDbCommand As SqliteCommand                ' command object
        Dim InsertRecordString As String

        Try
            ' There is no column list, so values fill the table's columns in order: command,
            ' description, value. QueryCommandValueTable reads description and value from columns
            ' 1 and 2 on the same basis.
            InsertRecordString = "INSERT INTO CommandValues VALUES(?,?,?)"
            myOleDbCommand = New SqliteCommand(InsertRecordString, con)
            ' Nothing arguments are stored as empty strings.
            myOleDbCommand.Parameters.AddWithValue(Nothing, If(command, ""))
            myOleDbCommand.Parameters.AddWithValue(Nothing, If(description, ""))
            myOleDbCommand.Parameters.AddWithValue(Nothing, If(value, ""))
            myOleDbCommand.ExecuteNonQuery()
            myOleDbCommand.Dispose()
            AddRecordToCommandValueDatabase = True
        Catch ex As Exception
            MsgBox("AddRecordToCommandValueDatabase(): Error adding " & command & " data: " & ex.Message)
            clsGlobal.AppendToErrorLog("AddRecordToCommandValueDatabase(): Error adding " & command & " data: " & ex.Message)
            AddRecordToCommandValueDatabase = False
        End Try
    End Function

    Function OpenCommandValueTable(ByVal databaseFilename As String) As Boolean
        Try
            ' Open the database, which will be in a folder located in the same directory as the executable.
            con.ConnectionString = ConnectionString(databaseFilename)
            con.Open()

            Return True
        Catch ex As Exception
            MsgBox("OpenCommandValueTable(): " & ex.Message)
            clsGlobal.AppendToErrorLog("OpenCommandValueTable(): " & ex.Message)
            con.Close()
            Return False
        End Try
    End Function

    Function CloseCommandValueTable() As Boolean
        Try
            con.Close()
            Return True
        Catch ex As Exception
            MsgBox("CloseCommandValueTable(): " & ex.Message)
            clsGlobal.AppendToErrorLog("CloseCommandValueTable(): " & ex.Message)
            ' Returns False after reporting; con may still be open.
            CloseCommandValueTable = False
        End Try
    End Function

    Function ClearCommandValueTable() As Boolean
        Dim myOleDbCommand As New SqliteCommand

        'Clear the CommandValues table in preparation for inserting new device specific data.
        Try
            ' This removes every row. Rows must be re-added with AddRecordToCommandValueDatabase
            ' before UpdateCommandValueRecord can change anything.
            myOleDbCommand = New SqliteCommand("DELETE FROM CommandValues", con)
            myOleDbCommand.ExecuteNonQuery()
            myOleDbCommand.Dispose()
            ClearCommandValueTable = True
        Catch ex As Exception
            MsgBox("ClearCommandValueTable(): " & ex.Message)
            clsGlobal.AppendToErrorLog("ClearCommandValueTable(): " & ex.Message)
            ClearCommandValueTable = False
        End Try
    End Function

    ''' <summary>
    ''' Read property value from Property database.
    ''' </summary>
    ''' <param name="command">GPT command that corresponds to a CommandValues table record, e.g. G1.1.</param>
    ''' <param name="value">GPT command's assigned values.</param>
    ''' <param name="description">Description of the command.</param>
    ''' <param name="quiet">True to suppress message box, false otherwise.</param>
    ''' <returns>True if successful, otherwise false.</returns>
    ''' <remarks></remarks>
    Public Function QueryCommandValueTable(ByVal command As String, ByRef value As String, ByRef description As String, Optional ByVal quiet As Boolean = False) As Boolean
        Dim cvDataAdapter As SqliteDataAdapter          ' database access object
        Dim sqlcmd As String                                 ' query string
        Dim cvData As New DataSet                               ' container for CommandValues database data

        cvDataAdapter = Nothing

        Try
            ' Build query string based on serial or parallel query performed.
            sqlcmd = "SELECT * FROM CommandValues WHERE Command = ?"

            ' Create data adapter and filter based on query.
            cvDataAdapter = New SqliteDataAdapter(sqlcmd, con)
            cvDataAdapter.SelectCommand.Parameters.AddWithValue("?", If(command, ""))
            cvDataAdapter.Fill(cvData, "CommandValues")

            ' If database for this command is empty, return message and Value = "".
            If cvData.Tables("CommandValues").Rows.Count = 0 Then
                If Not quiet Then
                    MsgBox("No command value information found in CommandValues table for command: " & command)
                End If
                Return False
            End If

            ' Read database for description and value.
            description = cvData.Tables("CommandValues").Rows(0)(1)
            value = cvData.Tables("CommandValues").Rows(0)(2)

            ' Cleanup.
            cvDataAdapter.Dispose()
            cvData.Dispose()

            QueryCommandValueTable = True
        Catch ex As Exception
            MsgBox("QueryCommandValueTable(): " & ex.Message)
            clsGlobal.AppendToErrorLog("QueryCommandValueTable(): " & ex.Message)

            ' Cleanup.
            If Not IsNothing(cvDataAdapter) Then
                cvDataAdapter.Dispose()
            End If
            cvData.Dispose()
            QueryCommandValueTable = False
        End Try
    End Function

    Function UpdateCommandValueRecord(ByVal command, ByVal value) As Boolean
        Dim sqlString As String
        Dim myOleDbCommand As SqliteCommand
        Dim recordsUpdated As Integer

        ' Update a single record in the CommandValues table.

        ' On first use, CommandValues table is empty and a silent update is performed to set 
        ' the values to nothing.  This causes an error in the type library and causes the program to bofor.
        ' A check has been added to check the results of the update and report a MsgBox status notification 
        ' if the records affected is not equal to 1.
        sqlString = "UPDATE CommandValues SET [Value] = ? WHERE [Command] = ?"
        myOleDbCommand = New SqliteCommand(sqlString, con)
        ' "?" parameters are bound by position to parameters without a name, so the value must be
        ' added before the command to match the SQL text. The "" & prefix turns Nothing into an
        ' empty string and passes both as strings.
        myOleDbCommand.Parameters.AddWithValue(Nothing, "" & value)
        myOleDbCommand.Parameters.AddWithValue(Nothing, "" & command)
        Try
            recordsUpdated = myOleDbCommand.ExecuteNonQuery()
            ' 0 means the command has no row, e.g. after ClearCommandValueTable, since UPDATE
            ' never inserts. More than 1 means duplicate rows were all changed. Both paths return
            ' False without writing the error log.
            If recordsUpdated <> 1 Then
                MsgBox("Error updating CommandValues table, " & command & "=" & value & ": Records updated = " & recordsUpdated.ToString())
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox("UpdateCommandValueRecord(): " & command & "=" & value & ": " & ex.Message)
            clsGlobal.AppendToErrorLog("UpdateCommandValueRecord(): " & command & "=" & value & ": " & ex.Message)
            Return False
        Finally
            myOleDbCommand.Dispose()
        End Try
    End Function
End Class
