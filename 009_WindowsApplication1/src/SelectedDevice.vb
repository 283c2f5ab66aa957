''' <summary>
''' The device picked in the start-up window. All forms share one instance through Instance, so a
''' change made on one form (a new baud rate, for example) is seen by all the others.
''' </summary>
Public Class SelectedDevice

    ' Use for singleton to control number of class instances.
    Public Shared ReadOnly Instance As New SelectedDevice

    ''' <summary>
    ''' Private so that Instance is the only object created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' One of the DEV_* names in clsGlobal: SMT, 745, 765, MET4, MET4A or OTHER.
    ''' </summary>
    Public Property DeviceType As String = DEV_OTHER
    Public Property SerialNumber As String = ""
    Public Property FirmwareVersion As String = ""
    ''' <summary>
    ''' Two digits, 01 to 98.
    ''' </summary>
    Public Property DeviceID As String = "01"
    Public Property ModelNumber As String = ""
    Public Property IQSupported As Boolean = False
    Public Property BaudRate As Integer = 9600
    ''' <summary>
    ''' The n of COMn.
    ''' </summary>
    Public Property COMPort As Integer = 1

End Class
