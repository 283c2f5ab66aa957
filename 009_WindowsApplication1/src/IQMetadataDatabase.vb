Imports System
Imports WindowsApplication1.DeviceDatabase

''' <summary>
''' Shared object that queries the connected device with the IQ serial commands and keeps the parsed
''' command list in IQData.
''' </summary>
Public Class IQMetadataDatabase
    Public Shared ReadOnly Instance As IQMetadataDatabase = New IQMetadataDatabase()

    ''' <summary>
    ''' DateTime ticks are 100 ns. A 2000 ms timeout is 2000 * (10000000 \ 1000) = 20,000,000 ticks,
    ''' that is 2 s.
    ''' </summary>
    Private Const TICKS_PER_SECOND As Integer = 10000000

    Private comPort As DQSerialIO = New DQSerialIO()
    Private device As SelectedDevice = SelectedDevice.Instance
    Private IQData As DQData

    Private Sub New()

    End Sub

    Public ReadOnly Property IQCommandCount() As Integer
        Get
            ' Reset to 0 at the start of every query, so it reflects only the most recent one.
            Return IQData.CommandCount
        End Get
    End Property

    Public ReadOnly Property Database() As DQData
        Get
            Return IQData
        End Get
    End Property

    ''' <summary>
    ''' Sends IQB and fills cmdGroups with one entry per group line, numbering Order from 0 in
    ''' arrival order. Returns False on any exception.
    ''' </summary>
    Public Function GetIQCommandGroups(ByVal quiet As Boolean, ByRef cmdGroups() As DQCommandGroup) As Boolean
        'Decleration of all serial port reconnection variables
        Dim bufferReady As Boolean = False
        Dim buffer As String = ""
        ' The watchdog starts counting before the port is opened, so time spent opening counts
        ' against the first 2 s.
        Dim TimeoutValue As Long = DateTime.Now.Ticks
        Const DefaultSerialTimeoutValue As Integer = 2000
        Dim serialTimeoutValue As Integer
        Dim serialString() As String             'Container for each command stored in a DQCommand

        Try
            ' Port settings are copied from SelectedDevice on every call, so a changed device
            ' takes effect on the next query.
            comPort.PortNum = device.COMPort
            comPort.Baud = device.BaudRate
            comPort.DevID = device.DeviceID

            comPort.OpenPort()

            'Send command to determine which commands are supported
            comPort.SendSimpleCommand("IQB")

            'Wait until serial string is obtained back from the IS device
            serialTimeoutValue = DefaultSerialTimeoutValue
            ' Unlike GetEndTerminatedSerialData, a timeout here just leaves the loop silently and
            ' parses whatever arrived.
            While True
                ' DoEvents lets other UI events run in the middle of this loop, including ones
                ' that could reach this object again.
                Application.DoEvents() 'Allow serial monitor events to interrupt this loop for a user commanded stop scan

                'Load up the scan serial string
                If (comPort.BytesToRead <> 0) Then
                    'Reset serial hang busy watch dog
                    TimeoutValue = DateTime.Now.Ticks

                    'Serial data has arrived!
                    bufferReady = True

                    'Load the scan serial string and start looking for the end terminator sent by the intelligent sensor
                    While (comPort.BytesToRead <> 0)
                        ' ReadChar returns a code, and Chr turns each one into a character.
                        buffer = buffer & Chr(comPort.ReadChar)
                    End While

                Else
                    'Check for EOS terminator "*END<CR><LF>"
                    If (Microsoft.VisualBasic.Right(buffer, 6) = ("*END" & Chr(&HD) & Chr(&HA))) Then
                        Exit While
                    End If
                End If

                'Check for serial hang
                If ((DateTime.Now.Ticks > TimeoutValue + (serialTimeoutValue * (TICKS_PER_SECOND \ 1000)))) Then
                    Exit While
                End If

            End While

            ' Closed before parsing. The Catch closes it too, so a parse error does not leave the
            ' port open.
            comPort.ClosePort()

            'All commands and responses have now been stored into serialString() as
            'serialstring(1) = Command 1:<SerialNumber><CR><LF>*Command 1:<SerialNumber><CR><LF>
            'serialstring(2) = Command 1:<SerialNumber><CR><LF>*Command 1:<SerialNumber><CR><LF>
            'serialstring(2) = Command 2:<SerialNumber><CR><LF>*Command 2:<SerialNumber><CR><LF>

            'Break out each command from each other
            serialString = buffer.Split(Chr(&HD))

            'Load groups into string data array:
            Dim index As Integer
            ' Splitting on CR alone leaves each later piece starting with LF.
            ' "A<CR><LF>B<CR><LF>*END<CR><LF>" gives "A", "<LF>B", "<LF>*END", "<LF>", count 4, so
            ' indices 0 to 1 are kept. The last two pieces are dropped even after a timeout. An
            ' empty buffer gives count 1, the loop does not run, and the result is still True.
            For index = 0 To serialString.Count - 3
                Dim endCharIndex As Integer
                Dim cmdGroupCommandsSplit() As String
                ' A line with no "}" makes element 1 missing. The resulting exception fails the
                ' whole call with False.
                cmdGroupCommandsSplit = serialString(index).Split(CChar("}"))

                ' Grows the ByRef array one slot per line. A longer array passed in ends up
                ' truncated to the parsed count; it is left untouched if no lines parse.
                ReDim Preserve cmdGroups(index)

                ' With no "{", IndexOf gives -1 and the whole text before "}" becomes the group
                ' name.
                endCharIndex = cmdGroupCommandsSplit(0).IndexOf("{")

                'Load group name
                cmdGroups(index).GroupName = cmdGroupCommandsSplit(0).Substring(endCharIndex + 1)

                'Load group commands
                cmdGroups(index).Commands = cmdGroupCommandsSplit(1).Substring(1)

                'Set order (starts at 0 and goes up indefinitely in relation to position in file)
                cmdGroups(index).Order = index
            Next

            GetIQCommandGroups = True
        Catch ex As Exception
            comPort.ClosePort()
            If quiet = False Then
                MsgBox("GetIQCommandGroups(): " & ex.Message)
            End If
            AppendToErrorLog("GetIQCommandGroups(): " & ex.Message)
            GetIQCommandGroups = False
        End Try

    End Function


    ''' <summary>
    ''' Sends IQA. Each line is split on "{" into name and value, description, range and menu items.
    ''' </summary>
    Public Function GetIQCommandDataFull(ByVal quiet As Boolean) As Boolean
        Dim buffer As String = ""
        Dim serialString() As String             'Container for each command stored in a DQCommand
        Dim commandSplit() As String

        Try
            ' On failure partway through, CommandCount covers only the entries completed.
            IQData.CommandCount = 0

            comPort.PortNum = device.COMPort
            comPort.Baud = device.BaudRate
            comPort.DevID = device.DeviceID

            comPort.OpenPort()

            'Send command to determine which commands are supported
            comPort.SendSimpleCommand("IQA")

            ' The result is not checked. After a timeout the port is already closed and the
            ' partial buffer is still parsed.
            GetEndTerminatedSerialData(buffer, False)

            comPort.ClosePort()

            'All commands and responses have now been stored into serialString() as
            'serialstring(1) = Command 1:<SerialNumber><CR><LF>*Command 1:<SerialNumber><CR><LF>
            'serialstring(2) = Command 1:<SerialNumber><CR><LF>*Command 1:<SerialNumber><CR><LF>
            'serialstring(2) = Command 2:<SerialNumber><CR><LF>*Command 2:<SerialNumber><CR><LF>

            'Break out each command from each other
            serialString = buffer.Split(Chr(&HD))

            Dim index As Integer
            Dim startCharIndex As Integer
            Dim colonIndex As Integer
            Dim cmdName As String

            ' The same count - 3 bound drops the "*END" piece and the trailing LF piece.
            For index = 0 To serialString.Count - 3

                'Split header part from value/description/range/menu items part of string
                commandSplit = serialString(index).Split(CChar("{"))

                'Create slot to store this command
                ReDim Preserve IQData.Commands(index)

                If (commandSplit.Count >= 1) Then
                    'Split up the header into the component parts and load into structure
                    'Load command name
                    'strip off starting characters to the left of the asterisk, and the index will be where the asterisk's location is.
                    startCharIndex = commandSplit(0).IndexOf("*")
                    ' Without an asterisk the line is logged but parsing continues on the
                    ' unstripped text.
                    If (startCharIndex >= 0) Then
                        'Asterisk is at startCharIndex, so everything on the left of it is omitted, leaving "<ResponsePrefix><CommandName>:<Value><CR><LF>" so
                        'commandSplit(0) has asterisk and everything to its left removed.
                        commandSplit(0) = commandSplit(0).Substring(startCharIndex + 1)
                    Else
                        If (quiet = False) Then
                            MsgBox("GetIQCommandDataFull(): Bad serial data received: " & serialString(index))
                        End If
                        AppendToErrorLog("GetIQCommandDataFull(): Bad serial data received: " & serialString(index))
                    End If

                    'Find the command name and value

                    'colonIndex will store the position of the ":" character
                    colonIndex = commandSplit(0).IndexOf(":")

                    'commandSplit(0) now has form "<CommandName>:<Value><CR><LF>"
                    If (colonIndex > 1) Then
                        'Strip off value to the left of the ":" character
                        cmdName = commandSplit(0).Substring(0, colonIndex)

                        'Work around for EDC firmware supporting both the BR and BR{dir} commands.  Both commands
                        'appear in the IQA list sent back from the EDC and both commands are assumed by the
                        'Mode 5 IQ test program to equite to the BR command.  In order to populate the dropdown
                        'combo box used to pick with command to change for the command authorization form, we will
                        'rename the BR{dir} command to BR and check for it so that only one BR ever appears.
                        If cmdName = "BR1" Then
                            ' Keeps a single BR and IA so CommandSupported("BR") and
                            ' CommandSupported("IA") match.
                            cmdName = "BR"
                        ElseIf cmdName = "IA1" Then
                            cmdName = "IA"
                        End If

                        'Load command name into structure
                        IQData.Commands(index).CommandName = cmdName

                    Else
                        ' Reached when the colon is missing or sits at position 0 or 1.
                        ' CommandName keeps its default. With no colon at all, colonIndex is -1
                        ' and the whole header below becomes the value.
                        If (quiet = False) Then
                            MsgBox("GetIQCommandDataFull(): Bad serial data received: " & serialString(index))
                        End If
                        AppendToErrorLog("GetIQCommandDataFull(): Bad serial data received: " & serialString(index))


                    End If
                End If

                'Load command value.
                'Right side of commandSplit(0) has variable text length value <CommandValue><CR><LF>

                'If this command returned a value
                '   load command data type and value
                'Else
                '   load command data type but not value (blank div)
                'End If
                If (commandSplit(0).Length - colonIndex - 1 >= 1) Then
                    'commandSplit(0) has form "<CommandName>:<CommandValue><CR><LF>"
                    'Remove colon and everything to its left, leaving value part with no colon in commandSplit(0)
                    IQData.Commands(index).Value = commandSplit(0).Substring(colonIndex + 1)    '<CommandData><CR><LF>
                Else
                    'Command gave no new data -> indicates a command procedure rather than just a command.  So set value to the blank div
                    'or start up the supscription process.
                    IQData.Commands(index).Value = " "
                End If

                'Strip off the end {CR}{LF} from the description
                If (commandSplit.Count >= 2) Then IQData.Commands(index).CommandDescription = Microsoft.VisualBasic.Left(commandSplit(1), commandSplit(1).Length - 1)    'data.commands(i).Command_Description=<CommandDescription>
                ' Left with a negative length throws, so an empty description, range or menu
                ' segment fails the whole call.
                If (commandSplit.Count >= 3) Then IQData.Commands(index).CommandRange = Microsoft.VisualBasic.Left(commandSplit(2), commandSplit(2).Length - 1)              'data.commands(i).Command_Range=<CommandRange>
                If (commandSplit.Count >= 4) Then IQData.Commands(index).MenuItems = Microsoft.VisualBasic.Left(commandSplit(3), commandSplit(3).Length - 1)                'data.commands(i).MenuItems=<MenuItems>

                ' Counted even for lines reported as bad, so CommandCount always equals the number
                ' of slots.
                IQData.CommandCount = IQData.CommandCount + 1
            Next index

            GetIQCommandDataFull = True
        Catch ex As Exception
            comPort.ClosePort()
            MsgBox("GetIQCommandDataFull(): " & ex.Message)
            AppendToErrorLog("GetIQCommandDataFull(): " & ex.Message)
            GetIQCommandDataFull = False
        End Try

    End Function

    ''' <summary>
    ''' Sends IQD. Each line is split on ":" and only element 1 becomes the value, so a value
    ''' containing ":" is cut at its first colon.
    ''' </summary>
    Public Function GetIQCommandDataValuesOnly(ByVal quiet As Boolean) As Boolean
        Dim startCharIndex As Integer
        Dim buffer As String = ""
        Dim serialString() As String             'Container for each command stored in a DQCommand
        Dim commandSplit() As String
        Dim cmdName As String

        Try
            IQData.CommandCount = 0

            comPort.PortNum = device.COMPort
            comPort.Baud = device.BaudRate
            comPort.DevID = device.DeviceID

            comPort.OpenPort()

            'Send command to determine which commands are supported
            comPort.SendSimpleCommand("IQD")

            ' The result is not checked; a timed-out partial buffer is still parsed.
            GetEndTerminatedSerialData(buffer, False)

            comPort.ClosePort()

            'All commands and responses have now been stored into serialString() as
            'serialstring(0) = BR1 <RANGE1>:<SerialNumber><CR><LF>
            'serialstring(1) = BC1 <RANGE2>:1<CR><LF>'
            'serialstring(2) = BS1 <range2>:5<CR><LF>'
            'serialstring(3) = CH:C0<CR><LF>*END<CR><LF>

            'Break out each command from each other
            serialString = buffer.Split(Chr(&HD))

            Dim index As Integer
            ' A line with no ":" has no element 1, and reading it below throws, failing the whole
            ' call.
            For index = 0 To serialString.Count - 3

                'Split header part from value/description/range/menu items part of string
                commandSplit = serialString(index).Split(CChar(":"))

                'load IQData commands() with array of commandSplit.Count
                ReDim Preserve IQData.Commands(index)

                'Need to strip off any comments or sub menu prefixes
                If (commandSplit.Count >= 1) Then
                    'Load command name
                    'strip off starting characters to the left of the asterisk, and the index will be where the asterisk's location is.
                    startCharIndex = commandSplit(0).IndexOf("*")
                    If (startCharIndex >= 0) Then
                        'Asterisk is at startCharIndex, so everything on the left of it is omitted, leaving "<ResponsePrefix><CommandName>:<Value><CR><LF>" so
                        'commandSplit(0) has asterisk and everything to its left removed.
                        commandSplit(0) = commandSplit(0).Substring(startCharIndex + 1)
                    Else
                        If (quiet = False) Then
                            MsgBox("GetIQCommandDataValuesOnly(): Bad serial data received: " & serialString(index))
                        End If
                        AppendToErrorLog("GetIQCommandDataValuesOnly(): Bad serial data received: " & serialString(index))
                    End If

                    ' Everything before the first colon is the name, so the renames below match
                    ' only an exact "BR1" or "IA1".
                    cmdName = commandSplit(0)
                    If (cmdName = "BR1") Then
                        cmdName = "BR"
                    ElseIf (cmdName = "IA1") Then
                        cmdName = "IA"
                    End If

                    'Load command name into structure
                    IQData.Commands(index).CommandName = cmdName
                End If

                'Load command value
                If (commandSplit(1) <> Nothing) Then
                    ' A string compared with Nothing equals "", so an empty value also gets the "
                    ' " marker.
                    IQData.Commands(index).Value = commandSplit(1)  '<CommandData><CR><LF>
                Else
                    'Command gave no new data -> indicates a command procedure rather than just a command.  So set value to the blank div
                    'or start up the supscription process.
                    IQData.Commands(index).Value = " "
                End If

                IQData.CommandCount = IQData.CommandCount + 1
            Next index

            GetIQCommandDataValuesOnly = True
        Catch ex As Exception
            comPort.ClosePort()
            MsgBox("GetIQCommandDataValuesOnly(): " & ex.Message)
            AppendToErrorLog("GetIQCommandDataValuesOnly(): " & ex.Message)
            GetIQCommandDataValuesOnly = False
        End Try

    End Function

    ''' <summary>
    ''' Same IQD query as GetIQCommandDataValuesOnly, but values containing ":" are rejoined.
    ''' </summary>
    Public Function UpdateIQCommandDataValues(ByVal quiet As Boolean) As Boolean
        Dim startCharIndex As Integer
        Dim buffer As String = ""
        Dim serialString() As String             'Container for each command stored in a DQCommand
        Dim commandSplit() As String
        Dim index, dataIndex As Integer
        Dim cmdName As String

        Try
            IQData.CommandCount = 0

            comPort.PortNum = device.COMPort
            comPort.Baud = device.BaudRate
            comPort.DevID = device.DeviceID

            comPort.OpenPort()

            'Send command to determine which commands are supported
            comPort.SendSimpleCommand("IQD")

            ' The result is not checked; a timed-out partial buffer is still parsed.
            GetEndTerminatedSerialData(buffer, False)

            comPort.ClosePort()

            'All commands and responses have now been stored into serialString() as
            'serialstring(0) = BR1 <RANGE1>:<SerialNumber><CR><LF>
            'serialstring(1) = BC1 <RANGE2>:1<CR><LF>'
            'serialstring(2) = BS1 <range2>:5<CR><LF>'
            'serialstring(3) = CH:C0<CR><LF>*END<CR><LF>

            'Break out each command from each other
            serialString = buffer.Split(Chr(&HD))

            For index = 0 To serialString.Count - 3

                'Split header part from value/description/range/menu items part of string
                commandSplit = serialString(index).Split(CChar(":"))

                'This part takes care of the special case where the response data contained a ":" character within the data,
                'so the parse by colon resulted in the data being split into multiple [index] values.  We join the data back up
                'into [1] as a prefix to this case.
                If commandSplit.Count > 2 Then
                    ' "*T:12:30:05" splits to "*T", "12", "30", "05", and element 1 becomes
                    ' "12:30:05". Later elements are left in place but unused.
                    For dataIndex = 2 To commandSplit.Count - 1
                        commandSplit(1) = commandSplit(1) & ":" & commandSplit(dataIndex)
                    Next
                End If

                'Need to strip off any comments or sub menu prefixes
                If (commandSplit.Count >= 1) Then
                    'Load command name
                    'strip off starting characters to the left of the asterisk, and the index will be where the asterisk's location is.
                    startCharIndex = commandSplit(0).IndexOf("*")
                    If (startCharIndex >= 0) Then
                        'Asterisk is at startCharIndex, so everything on the left of it is omitted, leaving "<ResponsePrefix><CommandName>:<Value><CR><LF>" so
                        'commandSplit(0) has asterisk and everything to its left removed.
                        commandSplit(0) = commandSplit(0).Substring(startCharIndex + 1)
                    Else
                        If (quiet = False) Then
                            MsgBox("UpdateIQCommandDataValues(): Bad serial data received: " & serialString(index))
                        End If
                        AppendToErrorLog("UpdateIQCommandDataValues(): Bad serial data received: " & serialString(index))
                    End If

                    ' Exact match only, as in GetIQCommandDataValuesOnly.
                    cmdName = commandSplit(0)
                    If (cmdName = "BR1") Then
                        cmdName = "BR"
                    ElseIf (cmdName = "IA1") Then
                        cmdName = "IA"
                    End If

                    'Load command name into structure
                    IQData.Commands(index).CommandName = cmdName

                End If

                'Load command value
                If commandSplit(1) <> Nothing Then
                    ' Empty text also compares equal to Nothing here.
                    IQData.Commands(index).Value = commandSplit(1)              '<CommandData><CR><LF>
                Else
                    'Command gave no new data -> indicates a command procedure rather than just a command.  So set value to the blank div
                    'or start up the supscription process.
                    IQData.Commands(index).Value = " "
                End If

                IQData.CommandCount = IQData.CommandCount + 1
            Next index

            UpdateIQCommandDataValues = True
        Catch ex As Exception
            comPort.ClosePort()
            MsgBox("UpdateIQCommandDataValues(): " & ex.Message)
            AppendToErrorLog("UpdateIQCommandDataValues(): " & ex.Message)
            UpdateIQCommandDataValues = False
        End Try

    End Function

    ''' <summary>
    ''' Appends to the caller's buffer without clearing it. Returns True once the terminator is
    ''' seen. On 2 s of silence it returns False after closing the port.
    ''' </summary>
    Private Function GetEndTerminatedSerialData(ByRef buffer As String, ByVal quiet As Boolean) As Boolean
        'Decleration of all serial port reconnection variables
        Dim bufferReady As Boolean = False
        Dim TimeoutValue As Long = DateTime.Now.Ticks
        Const DefaultSerialTimeoutValue As Integer = 2000
        Dim serialTimeoutValue As Integer

        Try
            'Wait until serial string is obtained back from the IS device
            serialTimeoutValue = DefaultSerialTimeoutValue
            While True
                Application.DoEvents() 'Allow serial monitor events to interrupt this loop for a user commanded stop scan

                'Load up the scan serial string
                If (comPort.BytesToRead <> 0) Then
                    'Reset serial hang busy watch dog
                    TimeoutValue = DateTime.Now.Ticks

                    'Serial data has arrived!
                    bufferReady = True

                    'Load the scan serial string and start looking for the end terminator sent by the intelligent sensor
                    While (comPort.BytesToRead <> 0)
                        ' Characters are appended one at a time until the input queue is empty.
                        buffer = buffer & Chr(comPort.ReadChar)
                    End While
                Else
                    'Check for EOS terminator "*END<CR><LF>"
                    If (Microsoft.VisualBasic.Right(buffer, 6) = ("*END" & Chr(&HD) & Chr(&HA))) Then
                        ' Leaves the loop only when no bytes are pending, so trailing bytes after
                        ' "*END" would still be read first.
                        Exit While
                    End If
                End If

                'Check for serial hang
                If ((DateTime.Now.Ticks > TimeoutValue + (serialTimeoutValue * (TICKS_PER_SECOND \ 1000)))) Then
                    ' Fires after 2,000,000 ms / 1000 * 10,000 = 20,000,000 ticks with no new
                    ' data.
                    If (quiet = False) Then
                        MsgBox("GetEndTerminatedSerialData(): Serial timeout")
                    End If
                    AppendToErrorLog("GetEndTerminatedSerialData(): Serial timeout")
                    ' Callers close the port again after this returns.
                    comPort.ClosePort()

                    Return False
                End If

            End While

            'Return True if it made it to this point without error
            Return True
        Catch ex As Exception
            If quiet = False Then
                MsgBox("GetEndTerminatedSerialData(): " & ex.Message)
            End If
            AppendToErrorLog("GetEndTerminatedSerialData(): " & ex.Message)
            ' The port is not closed on this path; the callers close it afterwards.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Searches only the first CommandCount entries, so the answer reflects the last query. After a
    ''' failed one, only the entries parsed before the failure are searched.
    ''' </summary>
    Public Function CommandSupported(ByVal Command As String) As Boolean
        Dim i As Integer
        For i = 0 To IQData.CommandCount - 1
            If IQData.Commands(i).CommandName = Command Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
