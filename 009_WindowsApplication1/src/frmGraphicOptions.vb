' A dialog that lets the user pick how the plot's X axis is shown (elapsed time or date and time),
' its unit, tick interval, visible span, data markers and background color. On load it reads the
' saved values from the VB program-settings registry area into private fields and shows them in
' the controls. OK reads the controls back into the same fields, pushes them to the shared plot
' object through ConfigureGraph and then writes them to the registry. The fields are the only
' state shared between the handlers, so ConfigureGraph and the save routine use whatever was last
' loaded or entered.
Imports System.Globalization
Imports System.Security.Permissions

Public Class frmGraphicOptions
    'Public class constants
    Friend Const X_AXIS_TYPE_ELAPSED_TIME As Integer = 0
    Public Const X_AXIS_TYPE_DATE_AND_TIME As Integer = 1
    Public Const X_AXIS_UNIT_SECONDS As Integer = 0
    Public Const X_AXIS_UNIT_MINUTES As Integer = 1
    Public Const X_AXIS_UNIT_HOURS As Integer = 2
    Public Const X_AXIS_UNIT_DAYS As Integer = 3
    Public Const PLOT_BACKGROUND_COLOR_WHITE As Integer = 0
    Public Const PLOT_BACKGROUND_COLOR_BLACK As Integer = 1

    'Private class constants
    Private Const SECONDS_PER_MINUTE As Double = 60.0
    Private Const SECONDS_PER_HOUR As Double = 60.0 * SECONDS_PER_MINUTE
    ''' <summary>
    ''' SECONDS_PER_DAY works out to 86400, so dividing a count of seconds by it gives a fraction of
    ''' a day.
    ''' </summary>
    Private Const SECONDS_PER_DAY As Double = 24.0 * SECONDS_PER_HOUR
    Private Const MINUTES_PER_DAY As Double = 60.0 * SECONDS_PER_MINUTE
    Private Const HOURS_PER_DAY As Double = 24.0
    Private Const DAYS_PER_SECOND As Double = 1.0 / SECONDS_PER_DAY
    Private Const DAYS_PER_MINUTE As Double = 1.0 / MINUTES_PER_DAY
    Private Const DAYS_PER_HOUR As Double = 1.0 / HOURS_PER_DAY

    ''' <summary>
    ''' These fields start with these values. They are replaced by the registry values or GetSetting
    ''' defaults once Load calls GetGraphicConfigDataFromRegistry.
    ''' </summary>
    Private gEnableDataMarkers As Boolean = False
    Private gXAxisType As Integer = X_AXIS_TYPE_ELAPSED_TIME
    Private gXAxisUnit As Integer = X_AXIS_UNIT_SECONDS
    Private gChartBackgroundColor As Integer = PLOT_BACKGROUND_COLOR_BLACK
    Private gXAxisInterval As Double = 1.0
    Private gXAxisSpan As Double = 10.0
    ''' <summary>
    ''' The plot is fetched from IOCompPlot.Instance when the form is built, and ConfigureGraph
    ''' writes every setting to it.
    ''' </summary>
    Private plot As IOCompPlot = IOCompPlot.Instance

    Public Sub New()
        ' Fixing the culture makes ToString and TryParse in this thread use "." as the decimal
        ' separator. Without it, the saved "10.0"-style values and the GetSetting defaults would
        ' not round-trip on a machine with a comma-decimal locale. This changes the culture of the
        ' whole calling thread, not just this form.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Before Load runs, this returns the field initializer value, not the saved one.
    ''' </summary>
    Public ReadOnly Property XAxisType() As Integer
        Get
            Return gXAxisType
        End Get
    End Property

    Public ReadOnly Property XAxisUnit() As Integer
        Get
            Return gXAxisUnit
        End Get
    End Property

    Private Sub frmGraphicOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Initialize form
        Call GetGraphicConfigDataFromRegistry()

        If gXAxisType = X_AXIS_TYPE_ELAPSED_TIME Then
            rbElapsedTime.Checked = True
        ElseIf gXAxisType = X_AXIS_TYPE_DATE_AND_TIME Then
            rbDateAndTime.Checked = True
        End If

        ' The stored unit is used directly as an index into the combo box items, and OK stores
        ' SelectedIndex back. The unit constants therefore have to follow the item order. An
        ' out-of-range value, such as -1 saved when nothing was selected, leaves the combo text
        ' unchanged.
        If gXAxisUnit >= 0 AndAlso gXAxisUnit <= cboXAxisUnit.Items.Count - 1 Then
            cboXAxisUnit.Text = CStr(cboXAxisUnit.Items(gXAxisUnit))
        End If

        txtXAxisInterval.Text = gXAxisInterval.ToString
        txtXAxisSpan.Text = gXAxisSpan.ToString

        If gEnableDataMarkers = True Then
            chkEnableDataMarkers.Checked = True
        Else
            chkEnableDataMarkers.Checked = False
        End If

        If gChartBackgroundColor = PLOT_BACKGROUND_COLOR_WHITE Then
            rbBackgroundColorWhite.Checked = True
        ElseIf gChartBackgroundColor = PLOT_BACKGROUND_COLOR_BLACK Then
            rbBackgroundColorBlack.Checked = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            'Validate controls and get data
            If rbElapsedTime.Checked = True Then
                gXAxisType = X_AXIS_TYPE_ELAPSED_TIME
            ElseIf rbDateAndTime.Checked = True Then
                gXAxisType = X_AXIS_TYPE_DATE_AND_TIME
            End If

            ' SelectedIndex is -1 when no item is selected. In that case no Case in ConfigureGraph
            ' matches, so the plot's interval, span or label keep their previous values.
            gXAxisUnit = cboXAxisUnit.SelectedIndex

            ' TryParse writes straight into the field, so a failed parse leaves it at 0. The axis
            ' type and unit have already been changed, but nothing is applied or saved because the
            ' form stays open.
            If Not Double.TryParse(txtXAxisInterval.Text, gXAxisInterval) Then
                MsgBox("X Axis Interval: Enter a valid floating point number ", , "Data input error")
                Exit Sub
            End If

            If Not Double.TryParse(txtXAxisSpan.Text, gXAxisSpan) Then
                MsgBox("X Axis Span: Enter a valid floating point number ", , "Data input error")
                Exit Sub
            End If

            If chkEnableDataMarkers.Checked = True Then
                gEnableDataMarkers = True
            Else
                gEnableDataMarkers = False
            End If

            If rbBackgroundColorWhite.Checked = True Then
                gChartBackgroundColor = PLOT_BACKGROUND_COLOR_WHITE
            ElseIf rbBackgroundColorBlack.Checked = True Then
                gChartBackgroundColor = PLOT_BACKGROUND_COLOR_BLACK
            End If

            ' The new values are applied to the plot first and then persisted. Each call catches
            ' its own errors, so a plot failure still lets the save run and the form close.
            Call ConfigureGraph()
            Call SaveGraphicConfigDataToRegistry()
            Me.Close()
        Catch ex As Exception
            MsgBox("btnOK_Click(): " & ex.Message)
            clsGlobal.AppendToErrorLog("btnOK_Click(): " & ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub cboXAxisUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboXAxisUnit.SelectedIndexChanged
        'Synchronize X axis unit in the Span and Interval text boxes
        lblXAxisIntervalUnit.Text = cboXAxisUnit.Text
        lblXAxisSpanUnit.Text = cboXAxisUnit.Text
    End Sub

    Public Sub ConfigureGraph()
        Try
            ' In date-and-time mode the plot's interval and span are given in days. Each unit is
            ' divided down to a fraction of a day: 30 seconds becomes 30 / 86400 ≈ 0.000347, and 6
            ' hours becomes 6 / 24 = 0.25.
            If gXAxisType = X_AXIS_TYPE_DATE_AND_TIME Then
                ' Configure graph to display date and time on X axis
                Select Case gXAxisUnit
                    Case X_AXIS_UNIT_SECONDS
                        plot.XAxisInterval = gXAxisInterval / SECONDS_PER_DAY
                        plot.XAxisSpan = gXAxisSpan / SECONDS_PER_DAY

                    Case X_AXIS_UNIT_MINUTES
                        ' With MINUTES_PER_DAY at 3600, dividing by it and multiplying by 2.5 is
                        ' the same as dividing by 1440. For example, 5 minutes gives 5 / 3600 ×
                        ' 2.5 ≈ 0.00347 days.
                        plot.XAxisInterval = gXAxisInterval / MINUTES_PER_DAY * 2.5
                        plot.XAxisSpan = gXAxisSpan / MINUTES_PER_DAY * 2.5

                    Case X_AXIS_UNIT_HOURS
                        plot.XAxisInterval = gXAxisInterval / HOURS_PER_DAY
                        plot.XAxisSpan = gXAxisSpan / HOURS_PER_DAY

                    Case X_AXIS_UNIT_DAYS
                        plot.XAxisInterval = gXAxisInterval
                        plot.XAxisSpan = gXAxisSpan
                End Select

                ' The date-and-time axis gets no label text, while elapsed mode names the unit.
                plot.XLabel = ""
            Else
                ' Configure graph to display elapsed time on X axis
                plot.XAxisInterval = gXAxisInterval
                plot.XAxisSpan = gXAxisSpan

                Select Case gXAxisUnit
                    Case X_AXIS_UNIT_SECONDS
                        plot.XLabel = "Elapsed time (seconds)"

                    Case X_AXIS_UNIT_MINUTES
                        plot.XLabel = "Elapsed time (minutes)"

                    Case X_AXIS_UNIT_HOURS
                        plot.XLabel = "Elapsed time (hours)"

                    Case X_AXIS_UNIT_DAYS
                        plot.XLabel = "Elapsed time (days)"

                End Select
            End If

            ' These three settings are applied whatever the axis mode. The axis type integer is
            ' passed straight to the plot as its axis style.
            plot.DataMarkers = gEnableDataMarkers
            plot.BackgroundColor = gChartBackgroundColor
            plot.XAxisStyle = gXAxisType
        Catch ex As Exception
            MsgBox("ConfigureGraph(): " & ex.Message)
            clsGlobal.AppendToErrorLog("ConfigureGraph(): " & ex.Message)
        End Try
    End Sub

    Public Sub SaveGraphicConfigDataToRegistry()
        Try
            Dim regWritePermission As RegistryPermission
            ' Write and Create are given one at a time, as Mono refuses the two together in the constructor.
            regWritePermission = New RegistryPermission(RegistryPermissionAccess.Write, "HKEY_CURRENT_USER\Software\VB and VBA Program Settings")
            regWritePermission.AddPathList(RegistryPermissionAccess.Create, "HKEY_CURRENT_USER\Software\VB and VBA Program Settings")

            ' SaveSetting stores each value as a string under the DQI3\GraphicSettings key of the
            ' current user's VB and VBA Program Settings area, which is where
            ' GetGraphicConfigDataFromRegistry reads them back.
            SaveSetting("DQI3", "GraphicSettings", "XAxisType", gXAxisType.ToString)
            SaveSetting("DQI3", "GraphicSettings", "XAxisUnit", gXAxisUnit.ToString)
            SaveSetting("DQI3", "GraphicSettings", "XAxisInterval", gXAxisInterval.ToString)
            SaveSetting("DQI3", "GraphicSettings", "XAxisSpan", gXAxisSpan.ToString)
            ' Boolean.ToString produces "True" or "False", which Boolean.TryParse accepts on
            ' reload.
            SaveSetting("DQI3", "GraphicSettings", "EnableDataMarkers", gEnableDataMarkers.ToString)
            SaveSetting("DQI3", "GraphicSettings", "ChartBackgroundColor", gChartBackgroundColor.ToString)
            ' The main form's log path is saved with the graphic settings, so it is only persisted
            ' when this save runs.
            SaveSetting("DQI3", "GraphicSettings", "LogFilePath", frmMain.logFilePath)
        Catch ex As Exception
            MsgBox("SaveGraphicConfigDataToRegistry(): " & ex.Message)
            clsGlobal.AppendToErrorLog("SaveGraphicConfigDataToRegistry(): " & ex.Message)
        End Try

    End Sub

    Public Sub GetGraphicConfigDataFromRegistry()
        Dim regReadPermission As RegistryPermission

        Try
            Dim val As String
            regReadPermission = New RegistryPermission(RegistryPermissionAccess.Read, "HKEY_CURRENT_USER\Software\VB and VBA Program Settings")

            ' Each read follows the same pattern: GetSetting returns the given default when the
            ' key is missing, and TryParse falls back to a hard-coded value when the stored text
            ' cannot be parsed.
            val = GetSetting("DQI3", "GraphicSettings", "XAxisType", X_AXIS_TYPE_ELAPSED_TIME.ToString)
            If Integer.TryParse(val, gXAxisType) = False Then
                gXAxisType = X_AXIS_TYPE_ELAPSED_TIME
            End If

            val = GetSetting("DQI3", "GraphicSettings", "XAxisUnit", X_AXIS_UNIT_SECONDS.ToString)
            If Integer.TryParse(val, gXAxisUnit) = False Then
                gXAxisUnit = X_AXIS_UNIT_SECONDS
            End If

            ' These defaults (10 and 60) are not the field initializers (1 and 10), so a first run
            ' shows 10 and 60.
            val = GetSetting("DQI3", "GraphicSettings", "XAxisInterval", "10.0")
            If Double.TryParse(val, gXAxisInterval) = False Then
                gXAxisInterval = 10.0
            End If

            val = GetSetting("DQI3", "GraphicSettings", "XAxisSpan", "60.0")
            If Double.TryParse(val, gXAxisSpan) = False Then
                gXAxisSpan = 60.0
            End If

            val = GetSetting("DQI3", "GraphicSettings", "EnableDataMarkers", "False")
            If Boolean.TryParse(val, gEnableDataMarkers) = False Then
                gEnableDataMarkers = False
            End If

            ' A missing key gives white, from the GetSetting default. An unparsable stored value
            ' gives black, from the TryParse fallback.
            val = GetSetting("DQI3", "GraphicSettings", "ChartBackgroundColor", PLOT_BACKGROUND_COLOR_WHITE.ToString)
            If Integer.TryParse(val, gChartBackgroundColor) = False Then
                gChartBackgroundColor = PLOT_BACKGROUND_COLOR_BLACK
            End If

            ' This overwrites the main form's log folder every time it runs, defaulting to
            ' DQI_DATA_PATH.
            frmMain.logFilePath = GetSetting("DQI3", "GraphicSettings", "LogFilePath", DQI_DATA_PATH)
        Catch ex As Exception
            MsgBox("GetGraphicConfigDataFromRegistry(): " & ex.Message)
            clsGlobal.AppendToErrorLog("GetGraphicConfigDataFromRegistry(): " & ex.Message)
        End Try
    End Sub

End Class
