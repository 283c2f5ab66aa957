' Runs the main form's lifetime and the in-place editing of the configuration tree. The
' constructor fixes the thread culture. Load raises the process priority, finds the database file
' and links the plot singleton to its control. Shown sets up the configuration tab and opens an
' editor on the first tree node, and configUnderway stays True from Load until then. In the tree,
' choosing from a combo cuts the text at its first colon and sets enterKeyPressed, so
' CellValueChanged calls UpdateDevice; other edits are put back to originalCellValue. Closing the
' form closes the shared serial port.
Imports System.Threading
Imports System.Globalization
Imports System.Math

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private lastTab As TabPage
    ''' <summary>
    ''' Run-state flags for the numeric, graphic and configuration work; configUnderway is True from
    ''' Load until the end of frmMain_Shown.
    ''' </summary>
    Private abortNumeric As Boolean = False
    Private configUnderway As Boolean = False
    Private numericUnderway As Boolean = False
    Private graphicUnderway As Boolean = False
    Private graphicAbort As Boolean = False
    Private clearButtonClicked As Boolean = False
    Private genericDevice As Boolean = False
    ''' <summary>
    ''' When True, closing this form ends the whole application, including any other open forms.
    ''' </summary>
    Private exitApp As Boolean = True
    Private cboMeasurementTypeIndex As Integer = 0
    Private db As DeviceDatabase = DeviceDatabase.Instance          'This instance will have an initial device loaded from the database
    Private comPort As DQSerialIO = New DQSerialIO()                'This instance is used by ALL tabs and functions
    Private iq As IQMetadataDatabase = IQMetadataDatabase.Instance
    Private device As SelectedDevice = SelectedDevice.Instance
    Private plot As IOCompPlot = IOCompPlot.Instance
    ''' <summary>
    ''' Set by a combo selection and cleared once CellValueChanged has called UpdateDevice; it
    ''' decides whether a cell change is kept.
    ''' </summary>
    Private enterKeyPressed As Boolean = False

    Public Sub New()

        ' Fixing en-US makes numbers format and parse with a '.' decimal point whatever the
        ' operating system's locale is.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US")

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' lastTab starts on the configuration tab, the first tab set up in frmMain_Shown.
        lastTab = TabConfig

    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If exitApp Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Every tab shares comPort, so it is closed once here when the main form closes.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        'Destructor is not run
        comPort.ClosePort()
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim thisProcess As Process

        configUnderway = True
        Text = "DQI 3 Configuration and Monitoring          Version " & Application.ProductVersion
        thisProcess = Process.GetCurrentProcess()
        ' This raises the priority class of the whole process, so it applies to every thread.
        ' Linux allows it to privileged users only; others go on at normal priority.
        Try
            thisProcess.PriorityClass = ProcessPriorityClass.High
        Catch ex As System.ComponentModel.Win32Exception
        End Try
        databaseFilename = GetDatabaseFilename()
        ' With no database file the program stops at once, before any UI is set up.
        If databaseFilename = "" Then
            End
        End If
        Me.CenterToScreen()
        ' The plot singleton must have its control before InitializeUI runs.
        plot.ControlObject = Plot1
        frmGraphicOptions.GetGraphicConfigDataFromRegistry()
        InitializeUI()

    End Sub

    Private Sub frmMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' Centres the panel in the tab control; for example, a width of 800 and a panel width of
        ' 300 give x = 400 - 150 = 250. CInt rounds any .5 to even.
        pnlNumeric.Location = New Point(CInt(TabControl1.Width / 2 - pnlNumeric.Width / 2), CInt(TabControl1.Height / 2 - pnlNumeric.Height / 2))

    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        'Perform all initializations for the first tab
        InitializeConfigTab()

        'finally push it to the TreeList  CONFIGURATION tab
        TreeList1.FocusedNode = TreeList1.Nodes.FirstNode
        ' Column index 3 is the cell the editor opens on, both here and after a setup change.
        TreeList1.FocusedColumn = TreeList1.Columns(3)
        TreeList1.ShowEditor()

        configUnderway = False

    End Sub

    Private Sub cboSetups_MouseWheel(sender As Object, e As MouseEventArgs) Handles cboSetups.MouseWheel
        If Not cboSetups.DroppedDown Then
            ' WinForms passes HandledMouseEventArgs for wheel events; setting Handled stops the
            ' default selection change. Mono passes plain MouseEventArgs, with nothing to set.
            Dim mouseArgs As HandledMouseEventArgs = TryCast(e, HandledMouseEventArgs)
            If mouseArgs IsNot Nothing Then mouseArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A new setup rebuilds the tree and puts the editor back on the first node, as frmMain_Shown
    ''' does.
    ''' </summary>
    Private Sub cboSetups_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSetups.SelectedIndexChanged
        Try
            PopulateTreeList()
            TreeList1.FocusedNode = TreeList1.Nodes.FirstNode
            TreeList1.FocusedColumn = TreeList1.Columns(3)
            TreeList1.ShowEditor()
        Catch ex As Exception
            MsgBox("cboSetups_SelectedIndexChanged(): " & ex.Message, MsgBoxStyle.OkOnly)
            AppendToErrorLog("cboSetups_SelectedIndexChanged(): " & ex.Message)
        End Try
    End Sub

    Private Sub TreeList1_CustomNodeCellEditForEditing(sender As Object, e As DevExpress.XtraTreeList.GetCustomNodeCellEditEventArgs) Handles TreeList1.CustomNodeCellEditForEditing
        Dim parameterName As String
        Dim i As Integer
        Dim menuItems() As String = Nothing

        Try
            parameterName = CStr(e.Node.GetValue(0))
            ' Fills menuItems for this parameter. If it stays Nothing, the cell keeps its default
            ' editor.
            GetTreeListComboBoxMenuItems(parameterName, menuItems)
            If menuItems IsNot Nothing Then
                e.RepositoryItem = RepositoryItemComboBox1
                RepositoryItemComboBox1.Items.Clear()
                For i = 0 To menuItems.GetUpperBound(0)
                    RepositoryItemComboBox1.Items.Add(menuItems(i))
                Next
                ' One row per item, so the whole list shows without scrolling; four items give
                ' upper bound 3 and 4 rows.
                RepositoryItemComboBox1.DropDownRows = menuItems.GetUpperBound(0) + 1
                RepositoryItemComboBox1.AutoComplete = False
            End If
        Catch ex As Exception
            MsgBox("TreeList1_CustomNodeCellEditForEditing(): " & ex.Message, MsgBoxStyle.OkOnly)
            AppendToErrorLog("TreeList1_CustomNodeCellEditForEditing(): " & ex.Message)
        End Try
    End Sub

    Private Sub TreeList1_CellValueChanged(sender As Object, e As DevExpress.XtraTreeList.CellValueChangedEventArgs) Handles TreeList1.CellValueChanged
        Try
            ' If a value was saved in originalCellValue and the change did not come from a combo
            ' selection, the cell is put back, so typed edits are not kept.
            If originalCellValue IsNot Nothing And Not enterKeyPressed Then
                node.SetValue(column, originalCellValue)
            End If
            If enterKeyPressed Then
                UpdateDevice()
                enterKeyPressed = False
            End If
        Catch ex As Exception
            MsgBox("TreeList1_CellValueChanged(): " & ex.Message, MsgBoxStyle.OkOnly)
            AppendToErrorLog("TreeList1_CellValueChanged(): " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only an accepted selection moves focus to the next node. FocusedNodeChanged then opens that
    ''' node's editor.
    ''' </summary>
    Private Sub RepositoryItemComboBox1_Closed(sender As Object, e As DevExpress.XtraEditors.Controls.ClosedEventArgs) Handles RepositoryItemComboBox1.Closed
        If e.CloseMode = DevExpress.XtraEditors.PopupCloseMode.Normal Then
            TreeList1.MoveNext()
        End If
    End Sub

    Private Sub RepositoryItemComboBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles RepositoryItemComboBox1.MouseWheel
        Dim mouseArgs As HandledMouseEventArgs = DirectCast(e, HandledMouseEventArgs)
        ' Marking the wheel event handled stops scrolling from changing the value of an open
        ' combo.
        mouseArgs.Handled = True
    End Sub

    Private Sub RepositoryItemComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RepositoryItemComboBox1.SelectedIndexChanged
        Dim editor As New DevExpress.XtraEditors.ComboBoxEdit()
        Try
            Application.DoEvents()
            editor = CType(sender, DevExpress.XtraEditors.ComboBoxEdit)
            ' Keeps only the text before the first colon, so a choice like "2:Medium" becomes "2".
            If editor.Text.Contains(":") Then
                editor.Text = editor.Text.Substring(0, editor.Text.IndexOf(":"))
            End If
            enterKeyPressed = True
        Catch ex As Exception
            MsgBox("RepositoryItemComboBox1_SelectedIndexChanged(): " & ex.Message, MsgBoxStyle.OkOnly)
            AppendToErrorLog("RepositoryItemComboBox1_SelectedIndexChanged(): " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' An editor is always opened on the newly focused node, so the user can type straight away.
    ''' </summary>
    Private Sub TreeList1_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged
        TreeList1.ShowEditor()
    End Sub

    Private Sub TreeList1_KeyDown(sender As Object, e As KeyEventArgs) Handles TreeList1.KeyDown
        Dim tree As DevExpress.XtraTreeList.TreeList = CType(sender, DevExpress.XtraTreeList.TreeList)
        ' Pressing Return on a row marked "Read-only" in column 2 skips to the next node, because
        ' it has nothing to edit.
        If e.KeyCode = Keys.Return And tree.FocusedNode.GetValue(2) = "Read-only" Then
            TreeList1.MoveNext()
        End If
    End Sub

End Class
