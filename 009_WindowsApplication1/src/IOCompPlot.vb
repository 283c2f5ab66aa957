' Wraps one Iocomp Plot control in a shared single instance, so the rest of the program can set
' titles, axis formats, tracking, markers, colors and data through simple properties and methods.
' ControlObject must be assigned before any other member is used, because every setter and method
' goes through it. The setters work on channel 0 and the first X and Y axes, while the title and
' data methods look items up by the names "Label 1" and "Channel 1", so the plot must contain
' items with those names. Only RingBufferSize keeps a local copy, which makes it the one setting
' that can be read back.
Imports Iocomp

Public Class IOCompPlot
    ''' <summary>
    ''' Created once when the class is first used; the private constructor stops any other instance
    ''' from being made.
    ''' </summary>
    Public Shared ReadOnly Instance As IOCompPlot = New IOCompPlot()

    Public Const PLOT_BACKGROUND_COLOR_WHITE As Integer = &H0
    Public Const PLOT_BACKGROUND_COLOR_BLACK As Integer = &H1

    'Setter/getter variables for XAxisStyle parameter
    Public Const PLOT_X_AXIS_STYLE_NUMBER As Integer = &H0
    Public Const PLOT_X_AXIS_STYLE_DATE As Integer = &H1

    ''' <summary>
    ''' Starts the stored ring buffer size at 0, so RingBufferSize reads 0 until it is set, whatever
    ''' the control holds.
    ''' </summary>
    Private Sub New()
        ringBufSize = 0
    End Sub

    Private _controlObject As Iocomp.Instrumentation.Plotting.Plot

    Public Property ControlObject() As Iocomp.Instrumentation.Plotting.Plot
        Get
            Return _controlObject
        End Get
        Set(ByVal value As Iocomp.Instrumentation.Plotting.Plot)
            _controlObject = value
        End Set
    End Property

    Public WriteOnly Property XLabel() As String
        Set(ByVal value As String)
            ControlObject.XAxes(0).TitleText = value
            ControlObject.XAxes(0).Title.Visible = True
        End Set
    End Property

    Public WriteOnly Property YLabel() As String
        Set(ByVal value As String)
            ControlObject.YAxes(0).TitleText = value
            ControlObject.YAxes(0).Title.Visible = True
        End Set
    End Property

    Public WriteOnly Property PlotTitle() As String
        Set(ByVal value As String)
            ' The lookup is by label name, so renaming or removing "Label 1" in the plot breaks
            ' this setter.
            ControlObject.Labels("Label 1").Text = value
        End Set
    End Property

    Public WriteOnly Property YTracking() As Boolean
        Set(ByVal value As Boolean)
            ControlObject.Channels(0).YAxis.Tracking.Enabled = value
            ' The style and the two scale display settings below are applied on every assignment,
            ' including False, so turning tracking off still changes how the Y scale text is
            ' formatted.
            ControlObject.Channels(0).YAxis.Tracking.Style = Types.PlotTrackingStyle.TextValueMinimum
            ControlObject.Channels(0).YAxis.ScaleDisplay.TextWidthMinAuto = True
            ControlObject.Channels(0).YAxis.ScaleDisplay.TextFormatting.PrecisionStyle = Types.PrecisionStyle.Numerical
        End Set
    End Property

    Public WriteOnly Property XTracking() As Boolean
        Set(ByVal value As Boolean)
            ControlObject.Channels(0).XAxis.Tracking.Enabled = value
        End Set
    End Property

    Public WriteOnly Property DataMarkers() As Boolean
        Set(ByVal value As Boolean)
            ControlObject.Channels.Trace(0).Markers.Visible = value
            ' Marker size is always set to 2, whichever visibility value is passed.
            ControlObject.Channels.Trace(0).Markers.Size = 2
        End Set
    End Property

    Public WriteOnly Property XAxisInterval() As Double
        Set(ByVal value As Double)
            ControlObject.XAxes(0).ScaleDisplay.GeneratorAuto.DesiredIncrement = value
        End Set
    End Property

    Public WriteOnly Property XAxisSpan() As Double
        Set(ByVal value As Double)
            ControlObject.Channels(0).XAxis.ScaleRange.Span = value
        End Set
    End Property

    Private ringBufSize As Integer
    Public Property RingBufferSize() As Integer
        Get
            Return ringBufSize
        End Get
        Set(ByVal value As Integer)
            ' The control is updated before the local copy, so if the assignment throws,
            ' ringBufSize keeps its old value and the getter still matches the control.
            ControlObject.Channels(0).RingBufferCount = value
            ringBufSize = value
        End Set
    End Property

    Public WriteOnly Property XAxisStyle() As Double
        Set(ByVal value As Double)
            ' The value is a Double compared with the integer constants, so anything except
            ' exactly 0 or 1 (for example 0.5) only shows the message and leaves the formatting
            ' unchanged.
            If (value <> PLOT_X_AXIS_STYLE_NUMBER And value <> PLOT_X_AXIS_STYLE_DATE) Then
                MsgBox("IOCompPlot XAxisStyle:  Illegal value.  Legal range: 0-1")
            ElseIf (value = PLOT_X_AXIS_STYLE_NUMBER) Then
                ControlObject.Channels(0).XAxis.TextFormatting.Style = Types.TextFormatDoubleStyle.Value
            ElseIf (value = PLOT_X_AXIS_STYLE_DATE) Then
                ControlObject.Channels(0).XAxis.TextFormatting.Style = Types.TextFormatDoubleStyle.UTDateTime
            End If
        End Set
    End Property

    Public WriteOnly Property BackgroundColor() As Integer
        Set(ByVal value As Integer)
            ' Any value other than the two color constants falls through both branches and changes
            ' nothing.
            If (value = PLOT_BACKGROUND_COLOR_WHITE) Then
                ControlObject.BackColor = Color.WhiteSmoke

                ControlObject.Labels("Label 1").ForeColor = Color.Black
                ControlObject.XAxes(0).Title.ForeColor = Color.Black
                ControlObject.YAxes(0).Title.ForeColor = Color.Black
                ControlObject.XAxes(0).ScaleDisplay.TickMajor.ForeColor = Color.Black
                ControlObject.YAxes(0).ScaleDisplay.TickMajor.ForeColor = Color.Black
                ControlObject.XAxes(0).ScaleDisplay.TickMid.ForeColor = Color.Black
                ControlObject.YAxes(0).ScaleDisplay.TickMid.ForeColor = Color.Black
                ControlObject.XAxes(0).ScaleDisplay.TickMinor.Color = Color.Black
                ControlObject.YAxes(0).ScaleDisplay.TickMinor.Color = Color.Black
                ControlObject.XAxes(0).ScaleDisplay.TickMajor.Color = Color.Black
                ControlObject.YAxes(0).ScaleDisplay.TickMajor.Color = Color.Black

            ElseIf (value = PLOT_BACKGROUND_COLOR_BLACK) Then
                ControlObject.BackColor = Color.Black

                ControlObject.Labels("Label 1").ForeColor = Color.White
                ControlObject.XAxes(0).Title.ForeColor = Color.White
                ControlObject.YAxes(0).Title.ForeColor = Color.White
                ControlObject.XAxes(0).ScaleDisplay.TickMajor.ForeColor = Color.White
                ControlObject.YAxes(0).ScaleDisplay.TickMajor.ForeColor = Color.White
                ControlObject.XAxes(0).ScaleDisplay.TickMid.ForeColor = Color.White
                ControlObject.YAxes(0).ScaleDisplay.TickMid.ForeColor = Color.White
                ControlObject.XAxes(0).ScaleDisplay.TickMinor.Color = Color.White
                ControlObject.YAxes(0).ScaleDisplay.TickMinor.Color = Color.White
                ControlObject.XAxes(0).ScaleDisplay.TickMajor.Color = Color.White
                ControlObject.YAxes(0).ScaleDisplay.TickMajor.Color = Color.White
            End If
        End Set
    End Property

    Public Sub ClearPlot()
        ControlObject.ClearAllData()
        ' Refresh redraws the control straight away, so the cleared plot is shown without waiting
        ' for new data.
        ControlObject.Refresh()
    End Sub

    Public Sub AddDataPointElapsedTime(ByVal x As Double, ByVal y As Double)
        ' Adds to the channel named "Channel 1", while the setters above act on Channels(0), so
        ' these should refer to the same channel.
        ControlObject.Channels("Channel 1").AddXY(x, y)
    End Sub

    Public Sub AddDataPointDateTime(ByVal y As Double)
        ' The X value is the current local time, which matches the date formatting selected by
        ' XAxisStyle with PLOT_X_AXIS_STYLE_DATE.
        ControlObject.Channels("Channel 1").AddXY(Now(), y)
    End Sub

    Public Sub ClearLegends()
        ControlObject.Legends.Clear()
    End Sub

End Class
