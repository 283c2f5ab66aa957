Option Explicit On
Imports System.IO.Ports
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Drives one COM port shared by instruments chained in a loop. Public calls report through Success
''' and SerialErrorMessage instead of throwing, except BytesToRead and ReadChar. Calls block the
''' calling thread and pump the form's message queue while they wait.
''' </summary>
Public Class DQSerialIO

    Private flag, abortSearch, serialSuccess, userChoseStopContinuousData As Boolean
    Private baudRate, comPortNum, maxLoopDevices, retries As Integer
    Private ParameterSetGetTimeout As Double
    Private findDevicesTimeoutSec As Double
    Private deviceID, measType As String
    Private baudRates() As Int32
    Private portNameBuffer() As String
    Private buf, ErrMessage, findDevicesProgressMessage As String
    Private detectDevStatusControl As Control
    ''' <summary>
    ''' Each character takes 10 bit times: a start bit, 8 data bits and a stop bit.
    ''' </summary>
    Private Const BITS_PER_CHAR As Integer = 10
    ''' <summary>
    ''' DateTime ticks are 100 ns long.
    ''' </summary>
    Private Const TICKS_PER_SECOND As Integer = 10000000
    Private Const MILLISECS_PER_MINUTE As Integer = 1000
    Private WithEvents comPort As IO.Ports.SerialPort
    ''' <summary>
    ''' Serial ports are COM1, COM2, ... on Windows and /dev/ttyS1, /dev/ttyS2, ... under Mono on
    ''' Linux. This class and its callers number them as COMn; the system's names are mapped with
    ''' this prefix.
    ''' </summary>
    Private Shared ReadOnly systemPortPrefix As String = If(IO.Path.DirectorySeparatorChar = "\"c, "COM", "/dev/ttyS")
    Private measTimeoutMs As Integer = MILLISECS_PER_MINUTE

    Public Sub New()
        abortSearch = False
        baudRate = 9600
        ' This order is the search order used by FindDevices.
        baudRates = New Integer() {9600, 19200, 115200, 57600, 38400, 2400, 1200, 4800, 300, 600}
        comPortNum = 1
        maxLoopDevices = 2
        retries = 0
        ParameterSetGetTimeout = CalculateParameterSetGetTimeoutSec()
        findDevicesTimeoutSec = CalculateFindDevicesTimeoutSec()
        deviceID = "01"
        measType = "P3"
        ErrMessage = ""
        findDevicesProgressMessage = ""
        Dim defaultPort As New IO.Ports.SerialPort
        defaultPort.Encoding = System.Text.Encoding.GetEncoding(28591)
    End Sub

    ''' <summary>
    ''' Setters never throw. A bad value leaves the old one in place and sets Success to False, with
    ''' the reason in SerialErrorMessage.
    ''' </summary>
    Public Property MaxDevicesInSerialLoop As Integer
        Get
            Return maxLoopDevices
        End Get
        Set(value As Integer)
            Dim serialErrorMsg As Exception = New Exception

            serialSuccess = True
            Try
                ' Both timeouts depend on the loop size, so they are recomputed here.
                If value >= 2 And value <= 98 Then
                    maxLoopDevices = value
                    ParameterSetGetTimeout = CalculateParameterSetGetTimeoutSec()
                    findDevicesTimeoutSec = CalculateFindDevicesTimeoutSec()
                Else
                    Throw New ArgumentOutOfRangeException("MaxDevicesInSerialLoop", "DQSerialIO parameter out of range: 2 - 98")
                End If
            Catch serialErrorMsg
                serialSuccess = False
                ErrMessage = serialErrorMsg.Message
            End Try
        End Set
    End Property

    Public WriteOnly Property FindDevicesStatusControl As Control
        Set(value As Control)
            detectDevStatusControl = value
        End Set
    End Property

    Public ReadOnly Property Success As Boolean
        Get
            Return serialSuccess
        End Get
    End Property

    Public ReadOnly Property SerialErrorMessage As String
        Get
            Return ErrMessage
        End Get
    End Property

    Public Property Baud As Integer
        Get
            Return baudRate
        End Get
        Set(ByVal value As Integer)
            Dim serialErrorMsg As Exception = New Exception

            Try
                serialSuccess = False
                ' The loop bound assumes baudRates has exactly ten entries.
                For i = 0 To 9
                    If value = baudRates(i) Then
                        baudRate = value
                        ParameterSetGetTimeout = CalculateParameterSetGetTimeoutSec()
                        findDevicesTimeoutSec = CalculateFindDevicesTimeoutSec()
                        serialSuccess = True
                        Exit For
                    End If
                Next
                If Not serialSuccess Then Throw New ArgumentOutOfRangeException("Baud", "DQSerialIO invalid parameter value.")
            Catch serialErrorMsg
                serialSuccess = False
                ErrMessage = serialErrorMsg.Message
            End Try
        End Set
    End Property

    Public Property NumRetries As Integer
        Get
            Return retries
        End Get
        Set(value As Integer)
            Dim serialErrorMsg As Exception = New Exception

            serialSuccess = True
            Try
                ' The accepted range is 0 to 10, since BITS_PER_CHAR is 10.
                If value >= 0 And value <= BITS_PER_CHAR Then
                    retries = value
                Else
                    Throw New ArgumentOutOfRangeException("NumRetries", "DQSerialIO parameter out of range: 0 - 10")
                End If
            Catch serialErrorMsg
                serialSuccess = False
                ErrMessage = serialErrorMsg.Message
            End Try
        End Set
    End Property

    Public Property PortNum As Integer
        Get
            Return comPortNum
        End Get
        Set(value As Integer)
            Dim serialErrorMsg As Exception = New Exception
            Dim i As Integer

            Try
                portNameBuffer = IO.Ports.SerialPort.GetPortNames()
                serialSuccess = True
                flag = False
                For i = 0 To UBound(portNameBuffer)
                    buf = portNameBuffer(i).Replace(systemPortPrefix, "COM")
                    ' Port names are read as "COM" plus a number; for example, "COM12" gives 12. A
                    ' name whose tail is not a number makes CInt throw, which ends the search with
                    ' Success False.
                    If CInt(buf.Substring(3, buf.Length - 3)) = value Then
                        ' An open port keeps its old name until OpenPort is called again.
                        comPortNum = value
                        flag = True
                        Exit For
                    End If
                Next
                If Not flag Then Throw New ArgumentOutOfRangeException("PortNum", "DQSerialIO: Invalid COM port number specified")
            Catch serialErrorMsg
                serialSuccess = False
                ErrMessage = serialErrorMsg.Message
            End Try
        End Set
    End Property

    Public Property DevID As String
        Get
            Return deviceID
        End Get
        Set(value As String)
            Dim serialErrorMsg As Exception = New Exception

            Try
                serialSuccess = True
                ' Or does not short-circuit, so CDbl also runs on non-numeric text and throws;
                ' that is caught and reported like a range error. "1" fails the length test, while
                ' "01" passes.
                If value.Length < 2 Or Not IsNumeric(value) Or CDbl(value) < 1 Or CDbl(value) > 99 Then
                    Throw New ArgumentOutOfRangeException("DevID", "DQSerialIO parameter out of range: 01 to 99")
                Else
                    deviceID = value
                End If
            Catch serialErrorMsg
                serialSuccess = False
                ErrMessage = serialErrorMsg.Message
            End Try
        End Set
    End Property

    Public Property MeasurementTimeoutMs As Integer
        Get
            Return measTimeoutMs
        End Get
        Set(value As Integer)
            Dim serialErrorMsg As Exception = New Exception

            Try
                ' Accepts 1 to 999,999 ms.
                If value > 0 And value < 1000000 Then
                    measTimeoutMs = value
                    serialSuccess = True
                Else
                    Throw New ArgumentOutOfRangeException("MeasurementTimeoutMs", "DQSerialIO parameter out of range: 1 to 1,000,000")
                End If
            Catch serialErrorMsg
                serialSuccess = False
                ErrMessage = serialErrorMsg.Message
            End Try
        End Set
    End Property

    Public Property MeasurementType As String
        Get
            Return measType
        End Get
        Set(value As String)
            Dim serialErrorMsg As Exception = New Exception

            serialSuccess = True
            Try
                ' The comparison ignores case, but the value is stored and sent as given.
                If value.ToUpper() = "E1" Or value.ToUpper() = "E3" Or value.ToUpper() = "E5" Or value.ToUpper() = "P1" _
                    Or value.ToUpper = "P3" Or value.ToUpper() = "Q1" Or value.ToUpper() = "Q3" Or value.ToUpper = "RH" _
                    Or value.ToUpper() = "TT" Then
                    measType = value
                Else
                    Throw New ArgumentOutOfRangeException("MeasurementType", "DQSerialIO parameter invalid.  Valid values: P1, P3, Q1, Q3, RH, TT")
                End If
            Catch serialErrorMsg
                serialSuccess = False
                ErrMessage = serialErrorMsg.Message
            End Try
        End Set
    End Property

    Public ReadOnly Property FindDevicesProgress As String
        Get
            Return findDevicesProgressMessage
        End Get
    End Property

    Public Function OpenPort() As Boolean
        Dim SerialErrorMsg As Exception

        Try
            ' Baud and PortNum changes take effect only here. The other port settings stay at the
            ' SerialPort defaults (8 data bits, no parity, 1 stop bit), which BITS_PER_CHAR
            ' assumes.
            comPort = My.Computer.Ports.OpenSerialPort(systemPortPrefix & comPortNum, baudRate)
            OpenPort = True
            serialSuccess = True
            ErrMessage = ""
        Catch SerialErrorMsg
            OpenPort = False
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
        End Try
    End Function

    Public Sub ClosePort()

        If Not comPort Is Nothing Then
            If comPort.IsOpen Then
                ' Waits for the output buffer to drain so a last command is not cut off by Close.
                ' There is no timeout on this wait.
                While comPort.BytesToWrite > 0
                    Application.DoEvents()
                End While
                comPort.Close()
            End If
        End If
        ' This always reports success and clears ErrMessage, so read SerialErrorMessage before
        ' calling it.
        serialSuccess = True
        ErrMessage = ""
    End Sub

    Public Sub SendSimpleCommand(ByVal Command As String)
        Dim serialCmd As String
        Dim SerialErrorMsg As Exception

        'Generic send command to instrument.  Commands that set parameters 
        'should use the Send command function and specify the address of the 
        'write enable command (EW, EP, or PW) in the Command argument.
        Try
            'Construct the output string and send it out the port
            serialCmd = "*" & deviceID & "00" & Command & Chr(13) & Chr(10)
            ' For example, ID 01 and P3 give "*0100P3" + CRLF. There is no open check here, and a
            ' missing port is reported through Success.
            comPort.Write(serialCmd)
            serialSuccess = True
            ErrMessage = ""
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
        End Try
    End Sub

    Public Sub SendString(Command As String)

        Try
            comPort.Write(Command + Chr(13) + Chr(10))
            serialSuccess = True
            ErrMessage = ""
        Catch e As Exception
            serialSuccess = False
            ErrMessage = e.Message
        End Try
    End Sub

    Public Sub SendChar(Command As Char)

        Try
            comPort.Write(Command)
            serialSuccess = True
            ErrMessage = ""
        Catch e As Exception
            serialSuccess = False
            ErrMessage = e.Message
        End Try
    End Sub

    Public Sub SendWriteCommand(ByVal EnableWriteCommand As String, ByVal Command As String, ByVal value As String)
        Dim serialCmd As String
        Dim SerialErrorMsg As Exception

        'Generic send command to instrument.  Commands that read parameters (measurement 
        'commands, parameter reads) should use the SendSimpleCommand function and 
        'not set EnableWriteCommand.  
        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling SendWriteCommand()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling SendWriteCommand()")
            ' Write-enable and the write go out in one line; for example, ID 01, EW, MD and 0 give
            ' "*0100EW*0100MD=0" + CRLF.
            serialCmd = "*" & deviceID & "00" & EnableWriteCommand & "*" & deviceID & "00" & Command & "=" & value _
                & chr(13) & chr(10)
            comPort.Write(serialCmd)
            serialSuccess = True
            ErrMessage = ""
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
        End Try
    End Sub

    Private Function SimpleGetResponse() As String
        Dim SerialErrorMsg As Exception
        Dim receiveBuffer As String

        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling SimpleGetResponse()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling SimpleGetResponse()")
            receiveBuffer = comPort.ReadLine()
            serialSuccess = True
            errMessage = ""
            Return receiveBuffer
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads until the buffer holds "*00" and a CRLF, then trims noise before the first "*" and
    ''' anything after the first LF. serialSuccess doubles as the loop's exit flag, so it stays
    ''' False while waiting.
    ''' </summary>
    Public Function GetResponse() As String
        Dim SerialErrorMsg As Exception
        Dim receiveBuffer As String
        Dim i, baudRateCounter As Integer
        Dim serialTimeout As Long

        baudRateCounter = 0
        receiveBuffer = ""
        serialTimeout = DateTime.Now.Ticks

        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling GetResponse()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling GetResponse()")
            serialSuccess = False

            Do
                If comPort.BytesToRead() <> 0 Then
                    serialTimeout = DateTime.Now.Ticks
                    While comPort.BytesToRead() <> 0
                        receiveBuffer += Chr(comPort.ReadChar())
                    End While
                End If

                If receiveBuffer.Contains("*00") And receiveBuffer.Contains(Chr(13) & Chr(10)) Then
                    If Not receiveBuffer.StartsWith("*") Then 'We received serial data, but missed the start of the message.
                        receiveBuffer = receiveBuffer.Substring(receiveBuffer.IndexOf("*")) 'Truncate receiveBuffer to start at command.
                    End If
                    If receiveBuffer.Contains("*00") And receiveBuffer.Contains(Chr(13)) And receiveBuffer.Contains(Chr(10)) Then
                        ' Substring(Length) is always "", so this tests whether anything follows
                        ' the first LF. Any such trailing data is cut off and not kept for the
                        ' next read.
                        If Not receiveBuffer.Substring(receiveBuffer.IndexOf(vbLf) + 1) = receiveBuffer.Substring(receiveBuffer.Length) Then
                            receiveBuffer = receiveBuffer.Remove(receiveBuffer.IndexOf(vbLf) + 1)
                        End If
                        serialSuccess = True
                    End If
                End If

                'look for possible mis-timing of serial port baud rate
                If receiveBuffer.Length > 1 Then
                    ' "?" and NUL characters are counted as signs of a baud mismatch. The count is
                    ' never reset and each pass rescans the whole buffer, so characters from
                    ' earlier passes count again.
                    For i = 0 To (receiveBuffer.Length - 1)
                        If receiveBuffer.Substring(i, 1) = "?" Or Asc(receiveBuffer.Substring(i, 1)) = 0 Then
                            baudRateCounter += 1
                            If baudRateCounter > 20 Then
                                Throw New Exception("Data received at wrong baud rate")
                            End If
                        End If
                    Next
                End If

                ' TICKS_PER_SECOND \ MILLISECS_PER_MINUTE is 10,000 ticks per millisecond, so the
                ' default measTimeoutMs of 1000 allows 10,000,000 ticks (1 s). serialTimeout
                ' restarts whenever bytes arrive, so this limits idle time, not total time.
                If DateTime.Now.Ticks > (serialTimeout + (CLng(measTimeoutMs) * (TICKS_PER_SECOND \ MILLISECS_PER_MINUTE))) Then Throw New Exception("Serial timeout")

            Loop While Not serialSuccess
            GetResponse = receiveBuffer
            serialSuccess = True
            ErrMessage = ""
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            Return ""
        End Try
    End Function


    Public Function TakeMeasurement() As String
        'This function sends "poll" commands to the instrument, checks the returned response for
        '*00, device ID, and measurement type (read-backs of the send command).  It also checks 
        'that a measurement was actually taken (not a "no measurement available" response), and
        'strips out the ","s, read-backs, \r, \n, and device ID to return just the numeric values.
        Dim response, responseData As String
        Dim retryCount As Integer
        Dim SerialErrorMsg As Exception

        ' retryCount starts at -1, so an empty reply gets retries+1 sends in all; for example,
        ' retries=2 allows 3 sends.
        retryCount = -1
        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling TakeMeasurement()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling TakeMeasurement()")

            'Execute measurement command.  NOTE that response with no numbers is returned if sensor specified but not connected
            Do
                Application.DoEvents()  'Flush any queued operations on the form
                SendSimpleCommand(measType)
                response = GetResponse()
                If Not serialSuccess Then Throw New Exception(ErrMessage)

                ' A reply identical to the sent command went round the loop unanswered, so no
                ' instrument has this ID.
                If response = "*" & deviceID & "00" & measType & vbCrLf Then Throw New Exception("Non-existent device ID " & deviceID)
                If response = "" Then
                    responseData = response
                Else
                    responseData = ParseMeasurementResponse(response)
                    Exit Do
                End If
                retryCount += 1
            Loop While Not retryCount = retries

            If retries <> 0 And retryCount = retries Then Throw New Exception(ErrMessage)

            serialSuccess = True
            ErrMessage = ""

        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            responseData = ""
        End Try
        Return responseData
    End Function

    Public Function SetParameter(ByVal enableWriteCommand As String, ByVal parameter As String, ByVal value As String) As String
        Dim response, parameterData As String
        Dim retryCount As Integer
        Dim SerialErrorMsg As Exception

        retryCount = -1
        parameterData = ""
        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling GetParameter()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling GetParameter()")

            'Execute parameter query command.   
            Application.DoEvents()  'Flush any queued operations on the form
            SendWriteCommand(enableWriteCommand, parameter, value)
            response = GetQueryResponse()
            If Not serialSuccess Then Throw New Exception(ErrMessage)

            If Not response = "" Then
                ' A reply that starts with the write-enable command as sent is its unanswered
                ' echo.
                If response.Substring(0, 7) = "*" & deviceID & "00" & enableWriteCommand Then Throw New Exception("Non-existent device ID " & deviceID)
                parameterData = ParseParameterResponse(response)
                If parameterData = "" Then Throw New Exception(ErrMessage)
            Else
                Throw New Exception(ErrMessage)
            End If
            If retries <> 0 And retryCount = retries Then Throw New Exception(ErrMessage)

            serialSuccess = True
            ErrMessage = ""
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            parameterData = ""
        End Try
        Return parameterData
    End Function

    Public Function GetParameter(ByVal parameter As String) As String
        Dim response, parameterData As String
        Dim retryCount As Integer
        Dim SerialErrorMsg As Exception

        retryCount = -1
        parameterData = ""
        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling GetParameter()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling GetParameter()")

            'Execute parameter query command.   
            Do
                Application.DoEvents()  'Flush any queued operations on the form
                SendSimpleCommand(parameter)
                response = GetQueryResponse()
                If Not serialSuccess Then Throw New Exception(ErrMessage)

                If Not response = "" Then
                    parameterData = ParseParameterResponse(response)
                    If Not parameterData = "" Then
                        ' A result equal to the parameter name is the query's own echo ("*0100MD"
                        ' + CRLF gives "MD"), so no instrument in the loop took this address.
                        If parameterData = parameter Then Throw New Exception("Non-existent device ID " & deviceID)
                        Exit Do
                    End If
                End If
                retryCount += 1
            Loop While Not retryCount = retries

            If retries <> 0 And retryCount = retries Then Throw New Exception(ErrMessage)

            serialSuccess = True
            ErrMessage = ""
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            parameterData = ""
        End Try
        Return parameterData
    End Function

    ''' <summary>
    ''' Framing is the same as GetResponse, but the idle limit is ParameterSetGetTimeout seconds
    ''' instead of measTimeoutMs.
    ''' </summary>
    Public Function GetQueryResponse() As String
        Dim SerialErrorMsg As Exception
        Dim receiveBuffer As String
        Dim i, baudRateCounter As Integer
        Dim serialTimeout As Long

        baudRateCounter = 0
        receiveBuffer = ""
        serialTimeout = DateTime.Now.Ticks

        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling GetQueryResponse()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling GetQueryResponse()")
            serialSuccess = False

            Do
                Application.DoEvents()  'Flush any queued operations on the form
                If comPort.BytesToRead() <> 0 Then
                    serialTimeout = DateTime.Now.Ticks
                    While comPort.BytesToRead() <> 0
                        receiveBuffer += Chr(comPort.ReadChar())
                    End While
                End If
                If receiveBuffer.Contains("*00") And receiveBuffer.Contains(Chr(13) & Chr(10)) Then
                    If Not receiveBuffer.StartsWith("*") Then 'We received serial data, but missed the start of the message.
                        receiveBuffer = receiveBuffer.Substring(receiveBuffer.IndexOf("*")) 'Truncate receiveBuffer to start at command.
                    End If
                    If receiveBuffer.Contains("*00") And receiveBuffer.Contains(Chr(13)) And receiveBuffer.Contains(Chr(10)) Then
                        If Not receiveBuffer.Substring(receiveBuffer.IndexOf(vbLf) + 1) = receiveBuffer.Substring(receiveBuffer.Length) Then
                            receiveBuffer = receiveBuffer.Remove(receiveBuffer.IndexOf(vbLf) + 1)
                        End If
                        serialSuccess = True
                    End If
                End If

                'look for possible mis-timing of serial port baud rate
                If receiveBuffer.Length > 1 Then
                    ' This uses the same baud-mismatch count as GetResponse.
                    For i = 0 To (receiveBuffer.Length - 1)
                        If receiveBuffer.Substring(i, 1) = "?" Or Asc(receiveBuffer.Substring(i, 1)) = 0 Then
                            baudRateCounter += 1
                            If baudRateCounter > 20 Then
                                Throw New Exception("Data received at wrong baud rate")
                            End If
                        End If
                    Next
                End If

                ' ParameterSetGetTimeout is in seconds. At 9600 baud with 2 loop devices it is
                ' about 3.0104 s (30,104,167 ticks). The clock restarts on each batch of received
                ' bytes.
                If DateTime.Now.Ticks > (serialTimeout + CInt(ParameterSetGetTimeout * TICKS_PER_SECOND)) Then Throw New Exception("Serial timeout")

            Loop While Not serialSuccess
            GetQueryResponse = receiveBuffer
            ErrMessage = ""
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Drops "*00tt" and the trailing CRLF and returns the text after "="; for example "*0001MD=1"
    ''' + CRLF gives "1". With no "=", IndexOf gives -1 and the whole remaining text is returned,
    ''' which GetParameter uses to detect an echo.
    ''' </summary>
    Private Function ParseParameterResponse(ByVal buffer As String) As String
        Dim isEqualSign As Integer
        Dim pollReturn As String

        If buffer.Length >= 8 Then
            buffer = buffer.Substring(5, buffer.Length - 7)
            isEqualSign = buffer.IndexOf("=")
            If isEqualSign <> 0 Then
                pollReturn = buffer.Substring(isEqualSign + 1)
                serialSuccess = True
                ErrMessage = ""
            Else
                pollReturn = ""
                serialSuccess = False
                ErrMessage = "String: " & buffer & ", expected parameter response."
            End If
        Else
            pollReturn = ""
            serialSuccess = False
            ErrMessage = "String: " & buffer & ", expected parameter response."
        End If
        Return pollReturn
    End Function

    ''' <summary>
    ''' Expects "*00tt" + data + CRLF. It drops the 5 leading characters, the trailing CRLF and one
    ''' leading comma; for example, "*0001,23.4" + CRLF gives "23.4".
    ''' </summary>
    Private Function ParseMeasurementResponse(ByVal buffer As String) As String
        Dim pollReturn As String

        If buffer.Length >= 7 And buffer.Substring(0, 3) = "*00" And buffer.Substring(buffer.Length - 2, 2) = vbCrLf Then
            pollReturn = buffer.Substring(5, buffer.Length - 7)
            If pollReturn.Substring(0, 1) = "," Then pollReturn = pollReturn.Substring(1)
            serialSuccess = True
            ErrMessage = ""
        Else
            pollReturn = ""
            serialSuccess = False
            ErrMessage = "ParseMeasurementResponse()  String: " & buffer & ", expected parameter response."
        End If
        Return pollReturn
    End Function

    Public Sub AbortFindDevices()
        abortSearch = True
    End Sub

    Public Function AvailableCOMPorts() As ArrayList
        Dim portList As New ArrayList
        Dim Port As String
        Dim SerialErrorMsg As Exception

        Try
            For Each Port In My.Computer.Ports.SerialPortNames
                portList.Add(Port.Replace(systemPortPrefix, "COM"))
            Next
            ' Names sort as text, so COM10 comes before COM2.
            portList.Sort()
            AvailableCOMPorts = portList
            serialSuccess = True
            ErrMessage = ""
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            AvailableCOMPorts = Nothing
        End Try
    End Function




    '************************************************************************************************
    ' GetIFReport returns the current number of  IF parameters with string delimiters.
    ' The "*" If1, "*" If2, If3 to  Ifn string is returned at once, as soon as it is
    ' acquired, with no delay time.  In this command each IF parameter is automatically  
    ' separated by a "*".  This command is used to read back data in PC programs.  
    ' 
    ' NOTE:
    ' GetIFReport() DOES NOT WORK WHEN THE INSTRUMENT IS IN THE CONTINUOUS SERIAL OUTPUT MODE
    ' 
    ' INPUT:
    ' Columns:  Shortest IF format 1 Longest IF format n
    ' 
    ' Return:   ReportString
    ' ReportString:	<CR><LF>*tt00If(1)*00If(2)*00If(n)<CR><LF>
    '                tt = 01 to 99
    ' n will vary based on number of parameters returned.
    ' 
    ' If(s) are equivalent to the single IF functions and all If
    ' parameters are separated by a "*".
    '************************************************************************************************
    Public Function GetIFReport(ByVal Columns As Integer) As String
        Dim SerialErrorMsg As Exception
        Dim timeoutUsec As Integer
        Dim collectedInput As String
        Dim serialTimeout As Long
        Dim continueWaiting As Boolean

        collectedInput = ""
        continueWaiting = False
        serialTimeout = DateTime.Now.Ticks

        ' Every rate that Baud and FindDevices can set is listed here, so timeoutUsec is always
        ' assigned. The values are DateTime ticks of 100 ns; 5,000,000 is 0.5 s.
        Select Case baudRate
            Case 300, 600, 1200
                timeoutUsec = 20000000

            Case 2400, 4800, 9600
                timeoutUsec = 5000000

            Case 19200, 38400
                timeoutUsec = 2500000

            Case 57600, 115200
                timeoutUsec = 1250000
        End Select

        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling GetIFReport()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling GetIFReport()")
            comPort.Encoding = System.Text.Encoding.GetEncoding(28591)
            ' ReadBufferSize cannot be changed while the port is open, so the port is closed and
            ' reopened. Unread input is lost.
            comPort.Close()
            comPort.ReadBufferSize = 8192
            comPort.Open()
            ' Columns is sent as decimal text; for example, ID 01 and Columns 3 give "*0100IF3" +
            ' CRLF.
            comPort.Write("*" & deviceID & "00IF" & Columns & vbCr & vbLf)
            serialSuccess = False

            Do
                Application.DoEvents()  'Flush any queued operations on the form

                If comPort.BytesToRead() <> 0 Then
                    serialTimeout = DateTime.Now.Ticks
                    continueWaiting = True
                    While comPort.BytesToRead() <> 0
                        collectedInput += Chr(comPort.ReadChar())
                    End While
                Else
                    'Wait until the last character comes in before terminating loop
                    If continueWaiting And ((DateTime.Now.Ticks - serialTimeout) > (3000000 + timeoutUsec)) Then
                        ' The report is complete once no byte has arrived for 3,000,000 +
                        ' timeoutUsec ticks, which is 0.8 s at 9600 baud.
                        serialSuccess = True
                        Exit Do
                    End If
                End If
                ' Before the first byte arrives, this is the only exit. It allows measTimeoutMs ×
                ' 10,000 ticks plus timeoutUsec, which is 1.5 s at the default 1000 ms and 9600
                ' baud.
                If DateTime.Now.Ticks > (serialTimeout + (CLng(measTimeoutMs) * 10000) + timeoutUsec) Then Throw New Exception("Serial timeout")
            Loop While Not serialSuccess


            serialSuccess = True
            ErrMessage = ""
            Return collectedInput
        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            Return ""
        End Try
    End Function

    Public Function CheckForContinuousSerialData(Optional ByRef serialData As String = "") As Boolean
        Dim SerialErrorMsg As Exception
        Dim serialTimeout As Long
        Dim maxWaitTimeSec As Double

        serialTimeout = DateTime.Now.Ticks
        Try
            ' This allows twenty characters per device plus 0.5 s. StopContinuousSerialData sets
            ' maxLoopDevices to 10 first, so at 9600 baud the window is 10/9600 × 20 × 10 + 0.5 ≈
            ' 0.708 s.
            maxWaitTimeSec = (1.0 / baudRate) * BITS_PER_CHAR * 20 * maxLoopDevices + 0.5
            serialData = ""
            ' Old input is dropped so that only data arriving during the window counts. The window
            ' runs its full length even after data arrives.
            comPort.DiscardInBuffer()
            Do
                ' Mono's ReadExisting waits for a byte when none is there, so it is called only when
                ' there is one.
                If comPort.BytesToRead > 0 Then serialData &= comPort.ReadExisting()
                Application.DoEvents()  'Flush any queued operations on the form
            Loop Until DateTime.Now.Ticks > (serialTimeout + CLng(maxWaitTimeSec * TICKS_PER_SECOND))
            If serialData.Length > 0 Then
                Return True
            Else
                Return False
            End If
        Catch SerialErrorMsg
            ' A failure reads as "no continuous data", which StopContinuousSerialData treats as
            ' nothing to stop.
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            Return False
        End Try

    End Function

    Private Function CalculateParameterSetGetTimeoutSec() As Double
        ' This allows five characters per device at BITS_PER_CHAR bit times each, plus 3 s. For
        ' example, at 9600 baud with 2 devices: 10/9600 × 5 × 2 ≈ 0.0104 s, plus 3, gives about
        ' 3.0104 s.
        Return (1.0 / baudRate) * BITS_PER_CHAR * 5 * maxLoopDevices + 3
    End Function

    Private Function CalculateFindDevicesTimeoutSec() As Double
        ' This uses the same character budget with a 0.5 s margin. At 9600 baud with 2 devices it
        ' is about 0.5104 s; at 300 baud with 98 devices it is about 16.83 s.
        Return (1.0 / baudRate) * BITS_PER_CHAR * 5 * maxLoopDevices + 0.5
    End Function

    ''' <summary>
    ''' Tries each rate in baudRates order and stops at the first one that gets a reply. Element 0
    ''' of the result is the baud rate as text, and elements 1 and up are the two-digit IDs found.
    ''' Element 0 is Nothing when nothing was found or the search was aborted. Baud is restored
    ''' before returning, but DevID is left at "99" or the last ID probed.
    ''' </summary>
    Public Function FindDevices(Optional ByRef continuousDataActive As Boolean = False) As String()
        Dim cntr1, cntr2, cntr3, exclamPos, loop_index As Integer
        Dim isFound As Boolean
        isFound = False
        Dim initialBaud As Long
        Dim dataPacket, respLine, initialLineData(0) As String
        Dim userResponse As Integer = 0

        dataPacket = ""  'Wipe out last data packet

        'Store initial baud rate
        initialBaud = baudRate

        serialSuccess = True

        'Stop any pending serial operations that might be running.
        abortSearch = False

        'Close the port
        ClosePort()

        'Open the port
        OpenPort()

        If Not serialSuccess Then
            'Error opening COM port.
            initialLineData(0) = Nothing  'Blank array
            FindDevices = initialLineData
            ' ClosePort clears ErrMessage, so the open error is saved here and put back
            ' afterwards.
            dataPacket = ErrMessage
            ClosePort()
            ErrMessage = dataPacket
            serialSuccess = False
            Exit Function
        End If

        'Cycle through all possible baud rates:
        For cntr1 = 0 To baudRates.GetUpperBound(0)

            If abortSearch Then Exit For

            'Send "*99VR" commands to all instruments in loop and query if any
            'respond with "*00", device ID, and "VR" read back.

            findDevicesProgressMessage = "Detecting devices on COM" & comPortNum & " at " & baudRates(cntr1) & " baud."
            If Not IsNothing(detectDevStatusControl) Then
                If TypeOf detectDevStatusControl Is TextBox Or TypeOf detectDevStatusControl Is Label Then
                    detectDevStatusControl.Text = "Detecting devices on COM" & comPortNum & " at " & baudRates(cntr1) & " baud."
                    detectDevStatusControl.Refresh()
                End If
            End If

            ' The port is reopened at each rate because OpenPort applies baudRate only when it
            ' creates the port.
            ClosePort()
            baudRate = baudRates(cntr1)
            OpenPort()
            comPort.DiscardInBuffer()

            ' Continuous output would mix with the VR replies, so it is stopped first. A declined
            ' prompt ends the whole search.
            If Not StopContinuousSerialData() Then
                abortSearch = True
                baudRate = initialBaud
                serialSuccess = False
                ErrMessage = "FindDevices() aborted."
                Exit For
            End If

            findDevicesTimeoutSec = CalculateFindDevicesTimeoutSec()

            deviceID = "99" 'Set up user input to "99" so that all devices respond 
            'to any query command.
            SendSimpleCommand("VR")

            'Wait 500 ms for responses
            For cntr2 = 1 To 50 'cntr2 is counter used to implement a delay period of 500 msec
                ' BITS_PER_CHAR is 10, so each sleep is 10 ms; changing that constant changes this
                ' delay.
                Thread.Sleep(BITS_PER_CHAR) 'This loop equals 0.5 sec.
                Application.DoEvents() 'Hype up Windows multi-tasking: Use this if you can forget about keeping things sequential
                'within Visual Basic function or want to carry on periodic comm with other instruments,
                'You may want to bust free from the serial receive "hold-off" loop which sometimes
                'locks up the CPU completely (no timeout!)
                'This UP to Windows scheduling/multitasking stuff also falls under "Threading and Locking"
            Next

            ' An empty result means a timeout, wrong-baud data or an abort. In each case the
            ' search moves on to the next rate.
            dataPacket = Get99CommandResponse("VR")
            If abortSearch Then
                baudRate = initialBaud
                serialSuccess = False
                ErrMessage = "FindDevices() aborted."
                Exit For
            End If
            If dataPacket.Length <= 0 Then
                isFound = False
            ElseIf dataPacket.Substring(0, 3) = "*00" Then
                initialLineData(0) = CStr(baudRate)

                cntr3 = 1

                ' Replies are split at CRLF using 1-based InStr positions. The loop ends on the
                ' returned broadcast line "*9900VR", or when no complete line is left.
                Do
                    Application.DoEvents()
                    loop_index += 1
                    exclamPos = InStr(cntr3, dataPacket, vbCrLf)  'Instr returns the first occurance
                    If Not exclamPos = 0 Then
                        respLine = dataPacket.Substring(cntr3 - 1, exclamPos - cntr3)
                        If respLine <> "*9900VR" Then
                            isFound = True
                            ReDim Preserve initialLineData(loop_index)
                            ' For example, "*0005VR..." gives ID "05".
                            initialLineData(loop_index) = respLine.Substring(3, 2) 'Array of device IDs found 
                            cntr3 = exclamPos + 2
                        End If
                    End If

                    Application.DoEvents()
                Loop While respLine <> "*9900VR" And exclamPos <> 0

                ' Index 0 holds the baud rate, so only indexes 1 and up are devices.
                If initialLineData.GetUpperBound(0) >= 1 Then
                    For cntr2 = 1 To initialLineData.GetUpperBound(0)
                        deviceID = initialLineData(cntr2)
                        respLine = GetParameter("MD")
                        If IsNumeric(respLine) Then
                            If CInt(respLine) > 1 Then
                                ' After the first Yes, here or in StopContinuousSerialData,
                                ' further devices are switched without asking.
                                If Not userChoseStopContinuousData Then
                                    userResponse = MsgBox("MD>1 detected.  Set MD=1?", MsgBoxStyle.YesNo)
                                End If
                                If userResponse = MsgBoxResult.Yes _
                                    Or userChoseStopContinuousData Then
                                    userChoseStopContinuousData = True
                                    SetParameter("EW", "MD", "1")
                                Else
                                    baudRate = initialBaud
                                    abortSearch = True
                                    serialSuccess = False
                                    ErrMessage = "FindDevices() aborted."
                                    ' This Exit For leaves only the device loop. abortSearch then
                                    ' blanks the result below.
                                    Exit For
                                End If
                            End If
                        End If
                        Application.DoEvents()
                    Next

                    serialSuccess = True
                    ErrMessage = ""
                    ' The first rate with devices ends the search, and later rates are not tried.
                    Exit For
                End If
            Else
                isFound = False
            End If

        Next
        ' Only element 0 is cleared and the IDs found stay in the array, so callers must test
        ' element 0.
        If Not isFound Or abortSearch Then
            initialLineData(0) = Nothing  'Blank array
        End If
        ClosePort()
        baudRate = initialBaud
        FindDevices = initialLineData

    End Function


    Private Function GetResponse99VR() As String
        Dim i, baudRateCounter As Integer
        Dim SerialErrorMsg As Exception
        Dim receiveBuffer, tmpReceiveBuffer, returnString As String
        Dim stringSplit() As String
        Dim serialTimeout As Long

        baudRateCounter = 0
        receiveBuffer = ""
        returnString = ""
        serialTimeout = DateTime.Now.Ticks

        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling GetResponse()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling GetResponse()")
            serialSuccess = False

            Do
                If comPort.BytesToRead() <> 0 Then
                    serialTimeout = DateTime.Now.Ticks
                    While comPort.BytesToRead() <> 0
                        receiveBuffer += Chr(comPort.ReadChar())
                        tmpReceiveBuffer &= receiveBuffer
                        Application.DoEvents()
                    End While
                End If

                If receiveBuffer.Length >= 9 Then
                    If receiveBuffer.Contains("*9900VR" & vbCrLf) Then
                        serialSuccess = True
                    End If
                End If

                'look for possible mis-timing of serial port baud rate
                If receiveBuffer.Length > 1 Then
                    For i = 0 To (receiveBuffer.Length - 1)
                        If receiveBuffer.Substring(i, 1) = "?" Or Asc(receiveBuffer.Substring(i, 1)) = 0 Then
                            baudRateCounter += 1
                            If baudRateCounter > 20 Then
                                receiveBuffer = ""
                                Exit Do
                            End If
                        End If
                    Next
                End If

                If DateTime.Now.Ticks > (serialTimeout + CInt(findDevicesTimeoutSec * TICKS_PER_SECOND)) Then Throw New Exception("Serial timeout")

            Loop While Not (serialSuccess Or abortSearch)

            If abortSearch Then
                GetResponse99VR = ""
                serialSuccess = False
                Exit Function
            End If

            If Not (receiveBuffer = "") Then
                'split the measurement response string (stringSplit) at every occurence of the "*" writing each split to the last entry in stringSplit
                stringSplit = receiveBuffer.Split("*"c)
                returnString = ""

                For Each resultItem In stringSplit
                    If resultItem.Length >= 7 Then
                        If resultItem.Substring(4, 2).ToUpper() = "VR" Then
                            returnString &= "*" & resultItem
                        End If
                    End If
                Next
            End If
            Return returnString

        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            Return ""
        End Try
    End Function


    '************************************************************************************************
    ' StopContinuousSerialData:
    ' Send a PC break signal to the serial ports to tell the devices to goto the
    ' idle state to stop the continuous serial port output.
    ' Stops the Meter from sending data to the computer.(MD=0), 
    '************************************************************************************************

    Public Function StopContinuousSerialData() As Boolean
        Dim tempMaxLoopDevices, exclamPos, cntr3 As Integer
        Dim receiveBuffer As String
        Dim viableReply As Boolean
        Dim curDeviceID, reply, deviceIDsProcessed As String

        tempMaxLoopDevices = maxLoopDevices
        cntr3 = 0
        receiveBuffer = ""
        deviceIDsProcessed = ""


        'Normally one would use the maximum number devices possible, 98, when looking for continuous serial data.
        'However, for instruments in a non-continuous serial output mode, one will normally specify the largest possible
        'device address or an address known to be larger than all of the addresses.  The set max devices to 10 here 
        'because instruments in continuous serial output mode will tend to spit out incorrect data on 
        'addresses *9902 to *9998.  Such data will be received correctly, but wouldn't match the device ID since the 
        'instrument doesn't directly detect any of those addresses.
        maxLoopDevices = 10

        ' maxLoopDevices was set to 10 for the listening window and is restored on every return
        ' path below, so any new exit must restore it too. With no data there is nothing to stop
        ' and True is returned. Data lacking "*00" or CRLF is treated as noise and also returns
        ' True without a prompt.
        If (CheckForContinuousSerialData(receiveBuffer)) Then  'Instruments in continuous data mode spit out data all the time
            If receiveBuffer.Contains("*00") And receiveBuffer.Contains(vbCrLf) Then  'Real data reply includes device address.  Ensures it is an instrument response
                'MD readback reply does not include device address.  Ensures it is an instrument response, not just noise on the serial lines
                If (MsgBox("Continuous serial data received.  Set MD=0?", MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                    ' Yes is remembered for the object's lifetime, so FindDevices then sets MD=1
                    ' without asking again. Only the No branch below clears it.
                    userChoseStopContinuousData = True
                    For cntr3 = 1 To 3 'Repeat 3 times, because the instrument spec. says to do this to get everything.  Tests suggest it is unnecessary.
                        Do
                            ' Each pass moves to the next "*" and takes the text up to the
                            ' following CRLF. The loop ends on the first fragment that is
                            ' incomplete or does not start with "*00".
                            exclamPos = receiveBuffer.IndexOf("*")
                            If Not exclamPos = -1 Then
                                receiveBuffer = receiveBuffer.Substring(exclamPos, receiveBuffer.Length - exclamPos)
                                If receiveBuffer.Contains(vbCrLf) And receiveBuffer.Length >= 5 Then 'Make sure that there is a complete set of data to read
                                    reply = receiveBuffer.Substring(0, receiveBuffer.IndexOf(vbCrLf)) 'Extract first datum in receive buffer
                                    receiveBuffer = receiveBuffer.Substring(1) 'Discard leading * so next * can be detected 
                                    'minimum response string is *, one digit addr, one to 5 digit value, CR, and LF
                                    If reply.Substring(0, 3) = "*00" Then
                                        ' Characters 3 and 4 of "*00tt..." are the sending
                                        ' instrument's ID.
                                        curDeviceID = reply.Substring(3, 2)
                                        ' deviceIDsProcessed holds IDs as "tt|", so each
                                        ' instrument gets MD=0 only once per pass.
                                        If Not deviceIDsProcessed.Contains(curDeviceID) Then
                                            ' deviceID is left at the last instrument addressed.
                                            deviceID = curDeviceID
                                            reply = SetParameter("EW", "MD", "0")
                                            If Not reply.Contains("*00" & curDeviceID & "MD") Then  'SetParameter() may have corrected a command swapping problem.  Make sure we don't have a legit MD parameter reply
                                                reply = GetResponse()
                                            End If
                                            deviceIDsProcessed &= deviceID & "|"
                                        End If
                                    Else
                                        viableReply = True
                                    End If
                                Else
                                    viableReply = True
                                End If
                            Else
                                viableReply = True
                            End If
                            Application.DoEvents() 'Flush any queued operations on the form

                        Loop While Not viableReply    'Pick up all data sent from instruments in loop
                        ' Between passes the line is listened to again. If it has gone quiet, the
                        ' remaining passes are skipped; otherwise the processed list is cleared so
                        ' that every instrument gets MD=0 again.
                        If cntr3 < 3 Then
                            comPort.DiscardInBuffer()
                            If CheckForContinuousSerialData(receiveBuffer) = False Then
                                Exit For  'No need to repeat if things have stabilized
                            Else
                                deviceIDsProcessed = "" 'Repeat.
                            End If
                        End If
                    Next
                Else
                    userChoseStopContinuousData = False
                    maxLoopDevices = tempMaxLoopDevices
                    ' Declining leaves the instruments streaming. FindDevices treats this False as
                    ' an abort.
                    Return False
                End If
            End If
        Else
            maxLoopDevices = tempMaxLoopDevices
            Return True
        End If

        maxLoopDevices = tempMaxLoopDevices
        Return True
    End Function


    ''' <summary>
    ''' Collects replies to a broadcast ("99") command until the echo "*9900" + Command is in the
    ''' buffer and the buffer ends in CRLF. It keeps only the "*"-separated replies whose characters
    ''' 4 and 5 match Command, ignoring case, and rejoins them with "*". It returns "" on timeout,
    ''' abort or wrong-baud data.
    ''' </summary>
    Public Function Get99CommandResponse(ByVal Command As String) As String
        Dim i, baudRateCounter As Integer
        Dim SerialErrorMsg As Exception
        Dim receiveBuffer, tmpReceiveBuffer, returnString As String
        Dim stringSplit() As String
        Dim serialTimeout As Long

        baudRateCounter = 0
        receiveBuffer = ""
        returnString = ""
        serialTimeout = DateTime.Now.Ticks

        Try
            If comPort Is Nothing Then Throw New Exception("Must open COM port prior to calling GetResponse()")
            If Not comPort.IsOpen Then Throw New Exception("Must open COM port prior to calling GetResponse()")
            serialSuccess = False

            Do
                If comPort.BytesToRead() <> 0 Then
                    serialTimeout = DateTime.Now.Ticks
                    While comPort.BytesToRead() <> 0
                        receiveBuffer += Chr(comPort.ReadChar())
                        tmpReceiveBuffer &= receiveBuffer
                        Application.DoEvents()
                    End While
                End If

                If receiveBuffer.Length >= 9 Then
                    If receiveBuffer.Contains("*9900" & Command) And receiveBuffer.Substring(receiveBuffer.Length - 2, 2) = vbCrLf Then
                        serialSuccess = True
                    End If
                End If

                'look for possible mis-timing of serial port baud rate
                If receiveBuffer.Length > 1 Then
                    For i = 0 To (receiveBuffer.Length - 1)
                        If receiveBuffer.Substring(i, 1) = "?" Or Asc(receiveBuffer.Substring(i, 1)) = 0 Then
                            baudRateCounter += 1
                            If baudRateCounter > 20 Then
                                ' Unlike GetResponse, this does not throw: the buffer is emptied
                                ' so the caller gets "" and FindDevices tries the next rate.
                                receiveBuffer = ""
                                Exit Do
                            End If
                        End If
                    Next
                End If

                ' This is an idle limit. At 9600 baud with 2 devices it allows about 5,104,167
                ' ticks without a new byte.
                If DateTime.Now.Ticks > (serialTimeout + CInt(findDevicesTimeoutSec * TICKS_PER_SECOND)) Then Throw New Exception("Serial timeout")
                Application.DoEvents()

            Loop While Not (serialSuccess Or abortSearch)

            If abortSearch Then
                Get99CommandResponse = ""
                serialSuccess = False
                Exit Function
            End If

            If Not (receiveBuffer = "") Then
                'split the measurement response string (stringSplit) at every occurence of the "*" writing each split to the last entry in stringSplit
                stringSplit = receiveBuffer.Split("*"c)
                returnString = ""

                For Each resultItem In stringSplit
                    If resultItem.Length >= 7 Then
                        ' Split removes the leading "*", so in "0001VR..." characters 4 and 5 are
                        ' the command.
                        If resultItem.Substring(4, 2).ToUpper() = Command.ToUpper() Then
                            returnString &= "*" & resultItem
                        End If
                    End If
                Next
            End If
            Return returnString

        Catch SerialErrorMsg
            serialSuccess = False
            ErrMessage = SerialErrorMsg.Message
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' These pass straight to the port: they do not update Success, and they throw if no port was
    ''' opened.
    ''' </summary>
    Public Function BytesToRead() As Long
        Return comPort.BytesToRead()
    End Function

    Public Function ReadChar() As Integer
        Return comPort.ReadChar()
    End Function

End Class
