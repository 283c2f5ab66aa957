Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim PlotChannelTrace1 As Global.Iocomp.Classes.PlotChannelTrace = New Global.Iocomp.Classes.PlotChannelTrace()
        Dim PlotDataCursorXY1 As Global.Iocomp.Classes.PlotDataCursorXY = New Global.Iocomp.Classes.PlotDataCursorXY()
        Dim PlotDataView1 As Global.Iocomp.Classes.PlotDataView = New Global.Iocomp.Classes.PlotDataView()
        Dim PlotLabelBasic1 As Global.Iocomp.Classes.PlotLabelBasic = New Global.Iocomp.Classes.PlotLabelBasic()
        Dim PlotLegendBasic1 As Global.Iocomp.Classes.PlotLegendBasic = New Global.Iocomp.Classes.PlotLegendBasic()
        Dim PlotXAxis1 As Global.Iocomp.Classes.PlotXAxis = New Global.Iocomp.Classes.PlotXAxis()
        Dim PlotYAxis1 As Global.Iocomp.Classes.PlotYAxis = New Global.Iocomp.Classes.PlotYAxis()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabConfig = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.pbActivityIndicator = New System.Windows.Forms.PictureBox()
        Me.btnReturnToStartup_Config = New System.Windows.Forms.Button()
        Me.btnConfigHelp = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboSetups = New System.Windows.Forms.ComboBox()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn4 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox()
        Me.TabNumeric = New System.Windows.Forms.TabPage()
        Me.pnlNumeric = New System.Windows.Forms.Panel()
        Me.lblFanStatus = New System.Windows.Forms.Label()
        Me.lblFanStatusLabel = New System.Windows.Forms.Label()
        Me.lblFanSpeedUnit = New System.Windows.Forms.Label()
        Me.btnNumericStop = New System.Windows.Forms.Button()
        Me.btnNumericStart = New System.Windows.Forms.Button()
        Me.lblSensorTempUnit = New System.Windows.Forms.Label()
        Me.lblFanSpeed = New System.Windows.Forms.Label()
        Me.lblPressureUnit = New System.Windows.Forms.Label()
        Me.lblFanSpeedLabel = New System.Windows.Forms.Label()
        Me.lblRHUnit = New System.Windows.Forms.Label()
        Me.lblRH = New System.Windows.Forms.Label()
        Me.lblRHLabel = New System.Windows.Forms.Label()
        Me.lblAirTempUnit = New System.Windows.Forms.Label()
        Me.lblAirTemp = New System.Windows.Forms.Label()
        Me.lblAirTempLabel = New System.Windows.Forms.Label()
        Me.lblTempPeriodUnit = New System.Windows.Forms.Label()
        Me.lblTempPeriod = New System.Windows.Forms.Label()
        Me.lblTempPeriodLabel = New System.Windows.Forms.Label()
        Me.lblPressurePeriodUnit = New System.Windows.Forms.Label()
        Me.lblPressurePeriod = New System.Windows.Forms.Label()
        Me.lblPressurePeriodLabel = New System.Windows.Forms.Label()
        Me.lblSensorTemp = New System.Windows.Forms.Label()
        Me.lblSensorTempLabel = New System.Windows.Forms.Label()
        Me.lblPressure = New System.Windows.Forms.Label()
        Me.lblPressureLabel = New System.Windows.Forms.Label()
        Me.btnNumericHelp = New System.Windows.Forms.Button()
        Me.btnReturnToStartup_Numeric = New System.Windows.Forms.Button()
        Me.TabGraphic = New System.Windows.Forms.TabPage()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnGraphicResume = New System.Windows.Forms.Button()
        Me.btnGraphicClear = New System.Windows.Forms.Button()
        Me.chkGraphicLogData = New System.Windows.Forms.CheckBox()
        Me.btnGraphicOptions = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnGraphicStop = New System.Windows.Forms.Button()
        Me.btnGraphicStart = New System.Windows.Forms.Button()
        Me.cboMeasurementType = New System.Windows.Forms.ComboBox()
        Me.btnGraphicHelp = New System.Windows.Forms.Button()
        Me.btnReturnToStartup_Graphic = New System.Windows.Forms.Button()
        Me.Plot1 = New Iocomp.Instrumentation.Plotting.Plot()
        Me.PlotToolBar1 = New Iocomp.Instrumentation.Plotting.PlotToolBarStandard()
        Me.PlotToolBarButton1 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton2 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton3 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton4 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton5 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton6 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton7 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton8 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton9 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton10 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton11 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton12 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton13 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton14 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton15 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton16 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton17 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton18 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton19 = New Iocomp.Classes.PlotToolBarButton()
        Me.PlotToolBarButton20 = New Iocomp.Classes.PlotToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSetupFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetUpDeviceFromFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintSaveConfigurationReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveIFDiagnosticReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ssMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssModelLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssModel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssSerialNumberLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssSerialNumber = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssIDLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssID = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssPortLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssPort = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssBaudLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ssBaud = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabControl1.SuspendLayout()
        Me.TabConfig.SuspendLayout()
        CType(Me.pbActivityIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabNumeric.SuspendLayout()
        Me.pnlNumeric.SuspendLayout()
        Me.TabGraphic.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabConfig)
        Me.TabControl1.Controls.Add(Me.TabNumeric)
        Me.TabControl1.Controls.Add(Me.TabGraphic)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(8, 27)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(0, 0)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(914, 622)
        Me.TabControl1.TabIndex = 0
        '
        'TabConfig
        '
        Me.TabConfig.Controls.Add(Me.Button1)
        Me.TabConfig.Controls.Add(Me.pbActivityIndicator)
        Me.TabConfig.Controls.Add(Me.btnReturnToStartup_Config)
        Me.TabConfig.Controls.Add(Me.btnConfigHelp)
        Me.TabConfig.Controls.Add(Me.Label1)
        Me.TabConfig.Controls.Add(Me.cboSetups)
        Me.TabConfig.Controls.Add(Me.TreeList1)
        Me.TabConfig.Location = New System.Drawing.Point(4, 25)
        Me.TabConfig.Name = "TabConfig"
        Me.TabConfig.Padding = New System.Windows.Forms.Padding(3)
        Me.TabConfig.Size = New System.Drawing.Size(906, 593)
        Me.TabConfig.TabIndex = 0
        Me.TabConfig.Text = "Configuration"
        Me.TabConfig.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(515, 29)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Test"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'pbActivityIndicator
        '
        Me.pbActivityIndicator.Cursor = System.Windows.Forms.Cursors.SizeNESW
        Me.pbActivityIndicator.Image = CType(resources.GetObject("pbActivityIndicator.Image"), System.Drawing.Image)
        Me.pbActivityIndicator.Location = New System.Drawing.Point(436, 303)
        Me.pbActivityIndicator.Name = "pbActivityIndicator"
        Me.pbActivityIndicator.Size = New System.Drawing.Size(32, 32)
        Me.pbActivityIndicator.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbActivityIndicator.TabIndex = 16
        Me.pbActivityIndicator.TabStop = False
        Me.pbActivityIndicator.Visible = False
        '
        'btnReturnToStartup_Config
        '
        Me.btnReturnToStartup_Config.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReturnToStartup_Config.Location = New System.Drawing.Point(722, 12)
        Me.btnReturnToStartup_Config.Name = "btnReturnToStartup_Config"
        Me.btnReturnToStartup_Config.Size = New System.Drawing.Size(117, 46)
        Me.btnReturnToStartup_Config.TabIndex = 15
        Me.btnReturnToStartup_Config.Text = "Return to Start-up Window"
        Me.btnReturnToStartup_Config.UseVisualStyleBackColor = True
        '
        'btnConfigHelp
        '
        Me.btnConfigHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfigHelp.BackgroundImage = My.Resources.Resources.QuestionMark
        Me.btnConfigHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnConfigHelp.Location = New System.Drawing.Point(854, 12)
        Me.btnConfigHelp.Name = "btnConfigHelp"
        Me.btnConfigHelp.Size = New System.Drawing.Size(46, 46)
        Me.btnConfigHelp.TabIndex = 6
        Me.btnConfigHelp.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Parameter groups"
        '
        'cboSetups
        '
        Me.cboSetups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSetups.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSetups.FormattingEnabled = True
        Me.cboSetups.Location = New System.Drawing.Point(136, 24)
        Me.cboSetups.Name = "cboSetups"
        Me.cboSetups.Size = New System.Drawing.Size(257, 24)
        Me.cboSetups.TabIndex = 4
        '
        'TreeList1
        '
        Me.TreeList1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TreeList1.Appearance.Empty.BackColor = System.Drawing.Color.White
        Me.TreeList1.Appearance.Empty.Options.UseBackColor = True
        Me.TreeList1.Appearance.HeaderPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.TreeList1.Appearance.HeaderPanel.Options.UseFont = True
        Me.TreeList1.Appearance.Row.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeList1.Appearance.Row.Options.UseFont = True
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2, Me.TreeListColumn3, Me.TreeListColumn4})
        Me.TreeList1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeList1.Location = New System.Drawing.Point(18, 89)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.OptionsView.AutoWidth = False
        Me.TreeList1.OptionsView.ShowIndentAsRowStyle = True
        Me.TreeList1.OptionsView.ShowIndicator = False
        Me.TreeList1.OptionsView.ShowRoot = False
        Me.TreeList1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemComboBox1})
        Me.TreeList1.RowHeight = 22
        Me.TreeList1.Size = New System.Drawing.Size(867, 461)
        Me.TreeList1.TabIndex = 17
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.AppearanceCell.Options.UseTextOptions = True
        Me.TreeListColumn1.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.TreeListColumn1.Caption = "Parameter"
        Me.TreeListColumn1.FieldName = "Parameter"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.OptionsColumn.AllowEdit = False
        Me.TreeListColumn1.OptionsColumn.AllowFocus = False
        Me.TreeListColumn1.OptionsColumn.AllowMove = False
        Me.TreeListColumn1.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn1.OptionsColumn.AllowSize = False
        Me.TreeListColumn1.OptionsColumn.AllowSort = False
        Me.TreeListColumn1.OptionsColumn.FixedWidth = True
        Me.TreeListColumn1.OptionsColumn.ReadOnly = True
        Me.TreeListColumn1.UnboundType = DevExpress.XtraTreeList.Data.UnboundColumnType.[String]
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "Description"
        Me.TreeListColumn2.FieldName = "Description"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        Me.TreeListColumn2.OptionsColumn.AllowEdit = False
        Me.TreeListColumn2.OptionsColumn.AllowFocus = False
        Me.TreeListColumn2.OptionsColumn.AllowMove = False
        Me.TreeListColumn2.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn2.OptionsColumn.AllowSize = False
        Me.TreeListColumn2.OptionsColumn.AllowSort = False
        Me.TreeListColumn2.OptionsColumn.FixedWidth = True
        Me.TreeListColumn2.OptionsColumn.ReadOnly = True
        Me.TreeListColumn2.UnboundType = DevExpress.XtraTreeList.Data.UnboundColumnType.[String]
        Me.TreeListColumn2.Visible = True
        Me.TreeListColumn2.VisibleIndex = 1
        Me.TreeListColumn2.Width = 390
        '
        'TreeListColumn3
        '
        Me.TreeListColumn3.Caption = "Range"
        Me.TreeListColumn3.FieldName = "Range"
        Me.TreeListColumn3.Name = "TreeListColumn3"
        Me.TreeListColumn3.OptionsColumn.AllowEdit = False
        Me.TreeListColumn3.OptionsColumn.AllowFocus = False
        Me.TreeListColumn3.OptionsColumn.AllowMove = False
        Me.TreeListColumn3.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn3.OptionsColumn.AllowSize = False
        Me.TreeListColumn3.OptionsColumn.AllowSort = False
        Me.TreeListColumn3.OptionsColumn.FixedWidth = True
        Me.TreeListColumn3.OptionsColumn.ReadOnly = True
        Me.TreeListColumn3.UnboundType = DevExpress.XtraTreeList.Data.UnboundColumnType.[String]
        Me.TreeListColumn3.Visible = True
        Me.TreeListColumn3.VisibleIndex = 2
        Me.TreeListColumn3.Width = 140
        '
        'TreeListColumn4
        '
        Me.TreeListColumn4.Caption = "Value"
        Me.TreeListColumn4.ColumnEdit = Me.RepositoryItemTextEdit1
        Me.TreeListColumn4.FieldName = "Value"
        Me.TreeListColumn4.Name = "TreeListColumn4"
        Me.TreeListColumn4.OptionsColumn.AllowMove = False
        Me.TreeListColumn4.OptionsColumn.AllowMoveToCustomizationForm = False
        Me.TreeListColumn4.OptionsColumn.AllowSize = False
        Me.TreeListColumn4.OptionsColumn.AllowSort = False
        Me.TreeListColumn4.OptionsColumn.FixedWidth = True
        Me.TreeListColumn4.UnboundType = DevExpress.XtraTreeList.Data.UnboundColumnType.[String]
        Me.TreeListColumn4.Visible = True
        Me.TreeListColumn4.VisibleIndex = 3
        Me.TreeListColumn4.Width = 240
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RepositoryItemTextEdit1.Appearance.Options.UseFont = True
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemComboBox1
        '
        Me.RepositoryItemComboBox1.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RepositoryItemComboBox1.Appearance.Options.UseFont = True
        Me.RepositoryItemComboBox1.AppearanceDropDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RepositoryItemComboBox1.AppearanceDropDown.Options.UseFont = True
        Me.RepositoryItemComboBox1.AutoHeight = False
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        '
        'TabNumeric
        '
        Me.TabNumeric.Controls.Add(Me.pnlNumeric)
        Me.TabNumeric.Controls.Add(Me.btnNumericHelp)
        Me.TabNumeric.Controls.Add(Me.btnReturnToStartup_Numeric)
        Me.TabNumeric.Location = New System.Drawing.Point(4, 25)
        Me.TabNumeric.Name = "TabNumeric"
        Me.TabNumeric.Padding = New System.Windows.Forms.Padding(3)
        Me.TabNumeric.Size = New System.Drawing.Size(906, 593)
        Me.TabNumeric.TabIndex = 1
        Me.TabNumeric.Text = "Numeric Display"
        Me.TabNumeric.UseVisualStyleBackColor = True
        '
        'pnlNumeric
        '
        Me.pnlNumeric.Controls.Add(Me.lblFanStatus)
        Me.pnlNumeric.Controls.Add(Me.lblFanStatusLabel)
        Me.pnlNumeric.Controls.Add(Me.lblFanSpeedUnit)
        Me.pnlNumeric.Controls.Add(Me.btnNumericStop)
        Me.pnlNumeric.Controls.Add(Me.btnNumericStart)
        Me.pnlNumeric.Controls.Add(Me.lblSensorTempUnit)
        Me.pnlNumeric.Controls.Add(Me.lblFanSpeed)
        Me.pnlNumeric.Controls.Add(Me.lblPressureUnit)
        Me.pnlNumeric.Controls.Add(Me.lblFanSpeedLabel)
        Me.pnlNumeric.Controls.Add(Me.lblRHUnit)
        Me.pnlNumeric.Controls.Add(Me.lblRH)
        Me.pnlNumeric.Controls.Add(Me.lblRHLabel)
        Me.pnlNumeric.Controls.Add(Me.lblAirTempUnit)
        Me.pnlNumeric.Controls.Add(Me.lblAirTemp)
        Me.pnlNumeric.Controls.Add(Me.lblAirTempLabel)
        Me.pnlNumeric.Controls.Add(Me.lblTempPeriodUnit)
        Me.pnlNumeric.Controls.Add(Me.lblTempPeriod)
        Me.pnlNumeric.Controls.Add(Me.lblTempPeriodLabel)
        Me.pnlNumeric.Controls.Add(Me.lblPressurePeriodUnit)
        Me.pnlNumeric.Controls.Add(Me.lblPressurePeriod)
        Me.pnlNumeric.Controls.Add(Me.lblPressurePeriodLabel)
        Me.pnlNumeric.Controls.Add(Me.lblSensorTemp)
        Me.pnlNumeric.Controls.Add(Me.lblSensorTempLabel)
        Me.pnlNumeric.Controls.Add(Me.lblPressure)
        Me.pnlNumeric.Controls.Add(Me.lblPressureLabel)
        Me.pnlNumeric.Location = New System.Drawing.Point(21, 87)
        Me.pnlNumeric.Name = "pnlNumeric"
        Me.pnlNumeric.Size = New System.Drawing.Size(856, 500)
        Me.pnlNumeric.TabIndex = 63
        '
        'lblFanStatus
        '
        Me.lblFanStatus.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblFanStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFanStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFanStatus.Location = New System.Drawing.Point(326, 394)
        Me.lblFanStatus.Name = "lblFanStatus"
        Me.lblFanStatus.Size = New System.Drawing.Size(171, 29)
        Me.lblFanStatus.TabIndex = 87
        Me.lblFanStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFanStatusLabel
        '
        Me.lblFanStatusLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblFanStatusLabel.AutoSize = True
        Me.lblFanStatusLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFanStatusLabel.Location = New System.Drawing.Point(136, 398)
        Me.lblFanStatusLabel.Name = "lblFanStatusLabel"
        Me.lblFanStatusLabel.Size = New System.Drawing.Size(116, 25)
        Me.lblFanStatusLabel.TabIndex = 86
        Me.lblFanStatusLabel.Text = "Fan Status"
        '
        'lblFanSpeedUnit
        '
        Me.lblFanSpeedUnit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblFanSpeedUnit.AutoSize = True
        Me.lblFanSpeedUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFanSpeedUnit.Location = New System.Drawing.Point(438, 347)
        Me.lblFanSpeedUnit.Name = "lblFanSpeedUnit"
        Me.lblFanSpeedUnit.Size = New System.Drawing.Size(59, 25)
        Me.lblFanSpeedUnit.TabIndex = 85
        Me.lblFanSpeedUnit.Text = "RPM"
        '
        'btnNumericStop
        '
        Me.btnNumericStop.Enabled = False
        Me.btnNumericStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNumericStop.Location = New System.Drawing.Point(454, 446)
        Me.btnNumericStop.Name = "btnNumericStop"
        Me.btnNumericStop.Size = New System.Drawing.Size(100, 39)
        Me.btnNumericStop.TabIndex = 64
        Me.btnNumericStop.Text = "Stop"
        Me.btnNumericStop.UseVisualStyleBackColor = True
        '
        'btnNumericStart
        '
        Me.btnNumericStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNumericStart.Location = New System.Drawing.Point(287, 446)
        Me.btnNumericStart.Name = "btnNumericStart"
        Me.btnNumericStart.Size = New System.Drawing.Size(100, 39)
        Me.btnNumericStart.TabIndex = 63
        Me.btnNumericStart.Text = "Start"
        Me.btnNumericStart.UseVisualStyleBackColor = True
        '
        'lblSensorTempUnit
        '
        Me.lblSensorTempUnit.AutoSize = True
        Me.lblSensorTempUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSensorTempUnit.Location = New System.Drawing.Point(686, 91)
        Me.lblSensorTempUnit.Name = "lblSensorTempUnit"
        Me.lblSensorTempUnit.Size = New System.Drawing.Size(36, 25)
        Me.lblSensorTempUnit.TabIndex = 66
        Me.lblSensorTempUnit.Text = "    "
        '
        'lblFanSpeed
        '
        Me.lblFanSpeed.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblFanSpeed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFanSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFanSpeed.Location = New System.Drawing.Point(326, 347)
        Me.lblFanSpeed.Name = "lblFanSpeed"
        Me.lblFanSpeed.Size = New System.Drawing.Size(91, 29)
        Me.lblFanSpeed.TabIndex = 84
        Me.lblFanSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPressureUnit
        '
        Me.lblPressureUnit.AutoSize = True
        Me.lblPressureUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPressureUnit.Location = New System.Drawing.Point(686, 51)
        Me.lblPressureUnit.Name = "lblPressureUnit"
        Me.lblPressureUnit.Size = New System.Drawing.Size(36, 25)
        Me.lblPressureUnit.TabIndex = 65
        Me.lblPressureUnit.Text = "    "
        '
        'lblFanSpeedLabel
        '
        Me.lblFanSpeedLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblFanSpeedLabel.AutoSize = True
        Me.lblFanSpeedLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFanSpeedLabel.Location = New System.Drawing.Point(136, 351)
        Me.lblFanSpeedLabel.Name = "lblFanSpeedLabel"
        Me.lblFanSpeedLabel.Size = New System.Drawing.Size(117, 25)
        Me.lblFanSpeedLabel.TabIndex = 83
        Me.lblFanSpeedLabel.Text = "Fan Speed"
        '
        'lblRHUnit
        '
        Me.lblRHUnit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblRHUnit.AutoSize = True
        Me.lblRHUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRHUnit.Location = New System.Drawing.Point(685, 279)
        Me.lblRHUnit.Name = "lblRHUnit"
        Me.lblRHUnit.Size = New System.Drawing.Size(31, 25)
        Me.lblRHUnit.TabIndex = 82
        Me.lblRHUnit.Text = "%"
        '
        'lblRH
        '
        Me.lblRH.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblRH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRH.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRH.Location = New System.Drawing.Point(326, 278)
        Me.lblRH.Name = "lblRH"
        Me.lblRH.Size = New System.Drawing.Size(341, 29)
        Me.lblRH.TabIndex = 81
        Me.lblRH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRHLabel
        '
        Me.lblRHLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblRHLabel.AutoSize = True
        Me.lblRHLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRHLabel.Location = New System.Drawing.Point(136, 282)
        Me.lblRHLabel.Name = "lblRHLabel"
        Me.lblRHLabel.Size = New System.Drawing.Size(179, 25)
        Me.lblRHLabel.TabIndex = 80
        Me.lblRHLabel.Text = "Relative Humidity"
        '
        'lblAirTempUnit
        '
        Me.lblAirTempUnit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblAirTempUnit.AutoSize = True
        Me.lblAirTempUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAirTempUnit.Location = New System.Drawing.Point(685, 237)
        Me.lblAirTempUnit.Name = "lblAirTempUnit"
        Me.lblAirTempUnit.Size = New System.Drawing.Size(35, 25)
        Me.lblAirTempUnit.TabIndex = 79
        Me.lblAirTempUnit.Text = "°C"
        '
        'lblAirTemp
        '
        Me.lblAirTemp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblAirTemp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAirTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAirTemp.Location = New System.Drawing.Point(326, 236)
        Me.lblAirTemp.Name = "lblAirTemp"
        Me.lblAirTemp.Size = New System.Drawing.Size(341, 29)
        Me.lblAirTemp.TabIndex = 78
        Me.lblAirTemp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAirTempLabel
        '
        Me.lblAirTempLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblAirTempLabel.AutoSize = True
        Me.lblAirTempLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAirTempLabel.Location = New System.Drawing.Point(136, 240)
        Me.lblAirTempLabel.Name = "lblAirTempLabel"
        Me.lblAirTempLabel.Size = New System.Drawing.Size(98, 25)
        Me.lblAirTempLabel.TabIndex = 77
        Me.lblAirTempLabel.Text = "Air Temp"
        '
        'lblTempPeriodUnit
        '
        Me.lblTempPeriodUnit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblTempPeriodUnit.AutoSize = True
        Me.lblTempPeriodUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempPeriodUnit.Location = New System.Drawing.Point(686, 165)
        Me.lblTempPeriodUnit.Name = "lblTempPeriodUnit"
        Me.lblTempPeriodUnit.Size = New System.Drawing.Size(35, 25)
        Me.lblTempPeriodUnit.TabIndex = 76
        Me.lblTempPeriodUnit.Text = "µs"
        '
        'lblTempPeriod
        '
        Me.lblTempPeriod.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblTempPeriod.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTempPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempPeriod.Location = New System.Drawing.Point(326, 165)
        Me.lblTempPeriod.Name = "lblTempPeriod"
        Me.lblTempPeriod.Size = New System.Drawing.Size(341, 29)
        Me.lblTempPeriod.TabIndex = 75
        Me.lblTempPeriod.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTempPeriodLabel
        '
        Me.lblTempPeriodLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblTempPeriodLabel.AutoSize = True
        Me.lblTempPeriodLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTempPeriodLabel.Location = New System.Drawing.Point(136, 169)
        Me.lblTempPeriodLabel.Name = "lblTempPeriodLabel"
        Me.lblTempPeriodLabel.Size = New System.Drawing.Size(134, 25)
        Me.lblTempPeriodLabel.TabIndex = 74
        Me.lblTempPeriodLabel.Text = "Temp Period"
        '
        'lblPressurePeriodUnit
        '
        Me.lblPressurePeriodUnit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblPressurePeriodUnit.AutoSize = True
        Me.lblPressurePeriodUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPressurePeriodUnit.Location = New System.Drawing.Point(685, 123)
        Me.lblPressurePeriodUnit.Name = "lblPressurePeriodUnit"
        Me.lblPressurePeriodUnit.Size = New System.Drawing.Size(35, 25)
        Me.lblPressurePeriodUnit.TabIndex = 73
        Me.lblPressurePeriodUnit.Text = "µs"
        '
        'lblPressurePeriod
        '
        Me.lblPressurePeriod.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblPressurePeriod.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPressurePeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPressurePeriod.Location = New System.Drawing.Point(326, 122)
        Me.lblPressurePeriod.Name = "lblPressurePeriod"
        Me.lblPressurePeriod.Size = New System.Drawing.Size(341, 29)
        Me.lblPressurePeriod.TabIndex = 72
        Me.lblPressurePeriod.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPressurePeriodLabel
        '
        Me.lblPressurePeriodLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblPressurePeriodLabel.AutoSize = True
        Me.lblPressurePeriodLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPressurePeriodLabel.Location = New System.Drawing.Point(136, 126)
        Me.lblPressurePeriodLabel.Name = "lblPressurePeriodLabel"
        Me.lblPressurePeriodLabel.Size = New System.Drawing.Size(166, 25)
        Me.lblPressurePeriodLabel.TabIndex = 71
        Me.lblPressurePeriodLabel.Text = "Pressure Period"
        '
        'lblSensorTemp
        '
        Me.lblSensorTemp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblSensorTemp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSensorTemp.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSensorTemp.Location = New System.Drawing.Point(326, 50)
        Me.lblSensorTemp.Name = "lblSensorTemp"
        Me.lblSensorTemp.Size = New System.Drawing.Size(341, 29)
        Me.lblSensorTemp.TabIndex = 70
        Me.lblSensorTemp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSensorTempLabel
        '
        Me.lblSensorTempLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblSensorTempLabel.AutoSize = True
        Me.lblSensorTempLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSensorTempLabel.Location = New System.Drawing.Point(136, 54)
        Me.lblSensorTempLabel.Name = "lblSensorTempLabel"
        Me.lblSensorTempLabel.Size = New System.Drawing.Size(140, 25)
        Me.lblSensorTempLabel.TabIndex = 69
        Me.lblSensorTempLabel.Text = "Sensor Temp"
        '
        'lblPressure
        '
        Me.lblPressure.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblPressure.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPressure.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPressure.Location = New System.Drawing.Point(326, 10)
        Me.lblPressure.Name = "lblPressure"
        Me.lblPressure.Size = New System.Drawing.Size(341, 29)
        Me.lblPressure.TabIndex = 68
        Me.lblPressure.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPressureLabel
        '
        Me.lblPressureLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblPressureLabel.AutoSize = True
        Me.lblPressureLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPressureLabel.Location = New System.Drawing.Point(136, 14)
        Me.lblPressureLabel.Name = "lblPressureLabel"
        Me.lblPressureLabel.Size = New System.Drawing.Size(98, 25)
        Me.lblPressureLabel.TabIndex = 67
        Me.lblPressureLabel.Text = "Pressure"
        '
        'btnNumericHelp
        '
        Me.btnNumericHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNumericHelp.BackgroundImage = My.Resources.Resources.QuestionMark
        Me.btnNumericHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnNumericHelp.Location = New System.Drawing.Point(854, 12)
        Me.btnNumericHelp.Name = "btnNumericHelp"
        Me.btnNumericHelp.Size = New System.Drawing.Size(46, 46)
        Me.btnNumericHelp.TabIndex = 43
        Me.btnNumericHelp.UseVisualStyleBackColor = True
        '
        'btnReturnToStartup_Numeric
        '
        Me.btnReturnToStartup_Numeric.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReturnToStartup_Numeric.Location = New System.Drawing.Point(722, 12)
        Me.btnReturnToStartup_Numeric.Name = "btnReturnToStartup_Numeric"
        Me.btnReturnToStartup_Numeric.Size = New System.Drawing.Size(117, 46)
        Me.btnReturnToStartup_Numeric.TabIndex = 42
        Me.btnReturnToStartup_Numeric.Text = "Return to Start-up Window"
        Me.btnReturnToStartup_Numeric.UseVisualStyleBackColor = True
        '
        'TabGraphic
        '
        Me.TabGraphic.Controls.Add(Me.Button2)
        Me.TabGraphic.Controls.Add(Me.btnGraphicResume)
        Me.TabGraphic.Controls.Add(Me.btnGraphicClear)
        Me.TabGraphic.Controls.Add(Me.chkGraphicLogData)
        Me.TabGraphic.Controls.Add(Me.btnGraphicOptions)
        Me.TabGraphic.Controls.Add(Me.Label2)
        Me.TabGraphic.Controls.Add(Me.btnGraphicStop)
        Me.TabGraphic.Controls.Add(Me.btnGraphicStart)
        Me.TabGraphic.Controls.Add(Me.cboMeasurementType)
        Me.TabGraphic.Controls.Add(Me.btnGraphicHelp)
        Me.TabGraphic.Controls.Add(Me.btnReturnToStartup_Graphic)
        Me.TabGraphic.Controls.Add(Me.Plot1)
        Me.TabGraphic.Controls.Add(Me.PlotToolBar1)
        Me.TabGraphic.Location = New System.Drawing.Point(4, 25)
        Me.TabGraphic.Name = "TabGraphic"
        Me.TabGraphic.Size = New System.Drawing.Size(906, 593)
        Me.TabGraphic.TabIndex = 2
        Me.TabGraphic.Text = "Graphic Display"
        Me.TabGraphic.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(533, 39)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 58
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'btnGraphicResume
        '
        Me.btnGraphicResume.Enabled = False
        Me.btnGraphicResume.Location = New System.Drawing.Point(551, 87)
        Me.btnGraphicResume.Name = "btnGraphicResume"
        Me.btnGraphicResume.Size = New System.Drawing.Size(70, 23)
        Me.btnGraphicResume.TabIndex = 57
        Me.btnGraphicResume.Text = "Resume"
        Me.btnGraphicResume.UseVisualStyleBackColor = True
        '
        'btnGraphicClear
        '
        Me.btnGraphicClear.Location = New System.Drawing.Point(647, 87)
        Me.btnGraphicClear.Name = "btnGraphicClear"
        Me.btnGraphicClear.Size = New System.Drawing.Size(65, 23)
        Me.btnGraphicClear.TabIndex = 56
        Me.btnGraphicClear.Text = "Clear"
        Me.btnGraphicClear.UseVisualStyleBackColor = True
        '
        'chkGraphicLogData
        '
        Me.chkGraphicLogData.AutoSize = True
        Me.chkGraphicLogData.Location = New System.Drawing.Point(820, 87)
        Me.chkGraphicLogData.Name = "chkGraphicLogData"
        Me.chkGraphicLogData.Size = New System.Drawing.Size(80, 20)
        Me.chkGraphicLogData.TabIndex = 53
        Me.chkGraphicLogData.Text = "Log data"
        Me.chkGraphicLogData.UseVisualStyleBackColor = True
        '
        'btnGraphicOptions
        '
        Me.btnGraphicOptions.Location = New System.Drawing.Point(734, 87)
        Me.btnGraphicOptions.Name = "btnGraphicOptions"
        Me.btnGraphicOptions.Size = New System.Drawing.Size(65, 23)
        Me.btnGraphicOptions.TabIndex = 52
        Me.btnGraphicOptions.Text = "Options"
        Me.btnGraphicOptions.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 16)
        Me.Label2.TabIndex = 51
        Me.Label2.Text = "Measurement type"
        '
        'btnGraphicStop
        '
        Me.btnGraphicStop.Enabled = False
        Me.btnGraphicStop.Location = New System.Drawing.Point(475, 87)
        Me.btnGraphicStop.Name = "btnGraphicStop"
        Me.btnGraphicStop.Size = New System.Drawing.Size(70, 23)
        Me.btnGraphicStop.TabIndex = 49
        Me.btnGraphicStop.Text = "Stop"
        Me.btnGraphicStop.UseVisualStyleBackColor = True
        '
        'btnGraphicStart
        '
        Me.btnGraphicStart.Location = New System.Drawing.Point(399, 87)
        Me.btnGraphicStart.Name = "btnGraphicStart"
        Me.btnGraphicStart.Size = New System.Drawing.Size(70, 23)
        Me.btnGraphicStart.TabIndex = 48
        Me.btnGraphicStart.Text = "Start"
        Me.btnGraphicStart.UseVisualStyleBackColor = True
        '
        'cboMeasurementType
        '
        Me.cboMeasurementType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMeasurementType.FormattingEnabled = True
        Me.cboMeasurementType.Location = New System.Drawing.Point(138, 34)
        Me.cboMeasurementType.Name = "cboMeasurementType"
        Me.cboMeasurementType.Size = New System.Drawing.Size(166, 24)
        Me.cboMeasurementType.TabIndex = 47
        '
        'btnGraphicHelp
        '
        Me.btnGraphicHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGraphicHelp.BackgroundImage = My.Resources.Resources.QuestionMark
        Me.btnGraphicHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnGraphicHelp.Location = New System.Drawing.Point(854, 12)
        Me.btnGraphicHelp.Name = "btnGraphicHelp"
        Me.btnGraphicHelp.Size = New System.Drawing.Size(46, 46)
        Me.btnGraphicHelp.TabIndex = 45
        Me.btnGraphicHelp.UseVisualStyleBackColor = True
        '
        'btnReturnToStartup_Graphic
        '
        Me.btnReturnToStartup_Graphic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReturnToStartup_Graphic.Location = New System.Drawing.Point(722, 12)
        Me.btnReturnToStartup_Graphic.Name = "btnReturnToStartup_Graphic"
        Me.btnReturnToStartup_Graphic.Size = New System.Drawing.Size(117, 46)
        Me.btnReturnToStartup_Graphic.TabIndex = 44
        Me.btnReturnToStartup_Graphic.Text = "Return to Start-up Window"
        Me.btnReturnToStartup_Graphic.UseVisualStyleBackColor = True
        '
        'Plot1
        '
        Me.Plot1.LoadingBegin()
        Me.Plot1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        PlotChannelTrace1.Color = System.Drawing.Color.Red
        PlotChannelTrace1.Name = "Channel 1"
        PlotChannelTrace1.TitleText = "Channel 1"
        PlotChannelTrace1.UserCanEdit = False
        Me.Plot1.Channels.Add(PlotChannelTrace1)
        PlotDataCursorXY1.Hint.Fill.Pen.Color = System.Drawing.SystemColors.InfoText
        PlotDataCursorXY1.Name = "Data-Cursor 1"
        PlotDataCursorXY1.TitleText = "Data-Cursor 1"
        PlotDataCursorXY1.UserCanEdit = False
        Me.Plot1.DataCursors.Add(PlotDataCursorXY1)
        PlotDataView1.Name = "Data-View 1"
        PlotDataView1.TitleText = "Data-View 1"
        PlotDataView1.UserCanEdit = False
        Me.Plot1.DataViews.Add(PlotDataView1)
        PlotLabelBasic1.DockOrder = 0
        PlotLabelBasic1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        PlotLabelBasic1.Name = "Label 1"
        PlotLabelBasic1.Text = ""
        PlotLabelBasic1.UserCanEdit = False
        Me.Plot1.Labels.Add(PlotLabelBasic1)
        PlotLegendBasic1.DockOrder = 0
        PlotLegendBasic1.Name = "Legend 1"
        PlotLegendBasic1.TitleText = "Legend 1"
        PlotLegendBasic1.UserCanEdit = False
        PlotLegendBasic1.Visible = False
        Me.Plot1.Legends.Add(PlotLegendBasic1)
        Me.Plot1.Location = New System.Drawing.Point(3, 116)
        Me.Plot1.Name = "Plot1"
        Me.Plot1.PrintAdapter.DocumentName = "DQI3"
        Me.Plot1.Size = New System.Drawing.Size(900, 474)
        Me.Plot1.TabIndex = 0
        PlotXAxis1.DockOrder = 0
        PlotXAxis1.Name = "X-Axis 1"
        PlotXAxis1.ScaleDisplay.TextFormatting.DateTimeFormat = "MM/dd/yy" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "hh:mm:ss"
        PlotXAxis1.ScaleDisplay.TextFormatting.PrecisionStyle = CType(2, Iocomp.Types.PrecisionStyle)
        PlotXAxis1.ScaleDisplay.TextFormatting.Style = CType(5, Iocomp.Types.TextFormatDoubleStyle)
        PlotXAxis1.ScaleRange.Span = 1.0R
        PlotXAxis1.Title.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        PlotXAxis1.Title.Text = "X-Axis 1"
        PlotXAxis1.UserCanEdit = False
        Me.Plot1.XAxes.Add(PlotXAxis1)
        PlotYAxis1.DockOrder = 0
        PlotYAxis1.Name = "Y-Axis 1"
        PlotYAxis1.ScaleDisplay.TextFormatting.PrecisionStyle = CType(2, Iocomp.Types.PrecisionStyle)
        PlotYAxis1.Title.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        PlotYAxis1.Title.Text = "Y-Axis 1"
        PlotYAxis1.UserCanEdit = False
        Me.Plot1.YAxes.Add(PlotYAxis1)
        Me.Plot1.LoadingEnd()
        '
        'PlotToolBar1
        '
        Me.PlotToolBar1.LoadingBegin()
        Me.PlotToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.PlotToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.PlotToolBarButton1, Me.PlotToolBarButton2, Me.PlotToolBarButton3, Me.PlotToolBarButton4, Me.PlotToolBarButton5, Me.PlotToolBarButton6, Me.PlotToolBarButton7, Me.PlotToolBarButton8, Me.PlotToolBarButton9, Me.PlotToolBarButton10, Me.PlotToolBarButton11, Me.PlotToolBarButton12, Me.PlotToolBarButton13, Me.PlotToolBarButton14, Me.PlotToolBarButton15, Me.PlotToolBarButton16, Me.PlotToolBarButton17, Me.PlotToolBarButton18, Me.PlotToolBarButton19, Me.PlotToolBarButton20})
        Me.PlotToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.PlotToolBar1.DropDownArrows = True
        Me.PlotToolBar1.ImageList = Me.ImageList1
        Me.PlotToolBar1.Location = New System.Drawing.Point(3, 87)
        Me.PlotToolBar1.Name = "PlotToolBar1"
        Me.PlotToolBar1.Plot = Me.Plot1
        Me.PlotToolBar1.ShowToolTips = True
        Me.PlotToolBar1.Size = New System.Drawing.Size(371, 28)
        Me.PlotToolBar1.TabIndex = 55
        Me.PlotToolBar1.LoadingEnd()
        '
        'PlotToolBarButton1
        '
        Me.PlotToolBarButton1.LoadingBegin()
        Me.PlotToolBarButton1.Enabled = False
        Me.PlotToolBarButton1.ImageIndex = 0
        Me.PlotToolBarButton1.Name = "PlotToolBarButton1"
        Me.PlotToolBarButton1.ToolTipText = "Tracking Resume"
        Me.PlotToolBarButton1.LoadingEnd()
        '
        'PlotToolBarButton2
        '
        Me.PlotToolBarButton2.LoadingBegin()
        Me.PlotToolBarButton2.Command = Iocomp.Types.PlotToolBarCommandStyle.Pause
        Me.PlotToolBarButton2.ImageIndex = 1
        Me.PlotToolBarButton2.Name = "PlotToolBarButton2"
        Me.PlotToolBarButton2.ToolTipText = "Tracking Pause"
        Me.PlotToolBarButton2.LoadingEnd()
        '
        'PlotToolBarButton3
        '
        Me.PlotToolBarButton3.LoadingBegin()
        Me.PlotToolBarButton3.Command = Iocomp.Types.PlotToolBarCommandStyle.None
        Me.PlotToolBarButton3.Enabled = False
        Me.PlotToolBarButton3.Name = "PlotToolBarButton3"
        Me.PlotToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PlotToolBarButton3.LoadingEnd()
        '
        'PlotToolBarButton4
        '
        Me.PlotToolBarButton4.LoadingBegin()
        Me.PlotToolBarButton4.Command = Iocomp.Types.PlotToolBarCommandStyle.ScrollAxesEnabled
        Me.PlotToolBarButton4.ImageIndex = 2
        Me.PlotToolBarButton4.Name = "PlotToolBarButton4"
        Me.PlotToolBarButton4.Pushed = True
        Me.PlotToolBarButton4.ToolTipText = "Axes Scroll"
        Me.PlotToolBarButton4.LoadingEnd()
        '
        'PlotToolBarButton5
        '
        Me.PlotToolBarButton5.LoadingBegin()
        Me.PlotToolBarButton5.Command = Iocomp.Types.PlotToolBarCommandStyle.ZoomAxesEnabled
        Me.PlotToolBarButton5.ImageIndex = 3
        Me.PlotToolBarButton5.Name = "PlotToolBarButton5"
        Me.PlotToolBarButton5.ToolTipText = "Axes Zoom"
        Me.PlotToolBarButton5.LoadingEnd()
        '
        'PlotToolBarButton6
        '
        Me.PlotToolBarButton6.LoadingBegin()
        Me.PlotToolBarButton6.Command = Iocomp.Types.PlotToolBarCommandStyle.None
        Me.PlotToolBarButton6.Enabled = False
        Me.PlotToolBarButton6.Name = "PlotToolBarButton6"
        Me.PlotToolBarButton6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PlotToolBarButton6.LoadingEnd()
        '
        'PlotToolBarButton7
        '
        Me.PlotToolBarButton7.LoadingBegin()
        Me.PlotToolBarButton7.Command = Iocomp.Types.PlotToolBarCommandStyle.ZoomOut
        Me.PlotToolBarButton7.ImageIndex = 4
        Me.PlotToolBarButton7.Name = "PlotToolBarButton7"
        Me.PlotToolBarButton7.ToolTipText = "Zoom-Out"
        Me.PlotToolBarButton7.LoadingEnd()
        '
        'PlotToolBarButton8
        '
        Me.PlotToolBarButton8.LoadingBegin()
        Me.PlotToolBarButton8.Command = Iocomp.Types.PlotToolBarCommandStyle.ZoomIn
        Me.PlotToolBarButton8.ImageIndex = 5
        Me.PlotToolBarButton8.Name = "PlotToolBarButton8"
        Me.PlotToolBarButton8.ToolTipText = "Zoom-In"
        Me.PlotToolBarButton8.LoadingEnd()
        '
        'PlotToolBarButton9
        '
        Me.PlotToolBarButton9.LoadingBegin()
        Me.PlotToolBarButton9.Command = Iocomp.Types.PlotToolBarCommandStyle.None
        Me.PlotToolBarButton9.Enabled = False
        Me.PlotToolBarButton9.Name = "PlotToolBarButton9"
        Me.PlotToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PlotToolBarButton9.LoadingEnd()
        '
        'PlotToolBarButton10
        '
        Me.PlotToolBarButton10.LoadingBegin()
        Me.PlotToolBarButton10.Command = Iocomp.Types.PlotToolBarCommandStyle.Select
        Me.PlotToolBarButton10.ImageIndex = 6
        Me.PlotToolBarButton10.Name = "PlotToolBarButton10"
        Me.PlotToolBarButton10.Pushed = True
        Me.PlotToolBarButton10.ToolTipText = "Select"
        Me.PlotToolBarButton10.LoadingEnd()
        '
        'PlotToolBarButton11
        '
        Me.PlotToolBarButton11.LoadingBegin()
        Me.PlotToolBarButton11.Command = Iocomp.Types.PlotToolBarCommandStyle.ZoomBox
        Me.PlotToolBarButton11.ImageIndex = 7
        Me.PlotToolBarButton11.Name = "PlotToolBarButton11"
        Me.PlotToolBarButton11.ToolTipText = "Zoom-Box"
        Me.PlotToolBarButton11.LoadingEnd()
        '
        'PlotToolBarButton12
        '
        Me.PlotToolBarButton12.LoadingBegin()
        Me.PlotToolBarButton12.Command = Iocomp.Types.PlotToolBarCommandStyle.DataCursor
        Me.PlotToolBarButton12.ImageIndex = 8
        Me.PlotToolBarButton12.Name = "PlotToolBarButton12"
        Me.PlotToolBarButton12.ToolTipText = "Data-Cursor"
        Me.PlotToolBarButton12.LoadingEnd()
        '
        'PlotToolBarButton13
        '
        Me.PlotToolBarButton13.LoadingBegin()
        Me.PlotToolBarButton13.Command = Iocomp.Types.PlotToolBarCommandStyle.None
        Me.PlotToolBarButton13.Enabled = False
        Me.PlotToolBarButton13.Name = "PlotToolBarButton13"
        Me.PlotToolBarButton13.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PlotToolBarButton13.LoadingEnd()
        '
        'PlotToolBarButton14
        '
        Me.PlotToolBarButton14.LoadingBegin()
        Me.PlotToolBarButton14.Command = Iocomp.Types.PlotToolBarCommandStyle.Edit
        Me.PlotToolBarButton14.ImageIndex = 9
        Me.PlotToolBarButton14.Name = "PlotToolBarButton14"
        Me.PlotToolBarButton14.ToolTipText = "Edit"
        Me.PlotToolBarButton14.Visible = False
        Me.PlotToolBarButton14.LoadingEnd()
        '
        'PlotToolBarButton15
        '
        Me.PlotToolBarButton15.LoadingBegin()
        Me.PlotToolBarButton15.Command = Iocomp.Types.PlotToolBarCommandStyle.None
        Me.PlotToolBarButton15.Enabled = False
        Me.PlotToolBarButton15.Name = "PlotToolBarButton15"
        Me.PlotToolBarButton15.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PlotToolBarButton15.Visible = False
        Me.PlotToolBarButton15.LoadingEnd()
        '
        'PlotToolBarButton16
        '
        Me.PlotToolBarButton16.LoadingBegin()
        Me.PlotToolBarButton16.Command = Iocomp.Types.PlotToolBarCommandStyle.Copy
        Me.PlotToolBarButton16.ImageIndex = 10
        Me.PlotToolBarButton16.Name = "PlotToolBarButton16"
        Me.PlotToolBarButton16.ToolTipText = "Copy to Clipboard"
        Me.PlotToolBarButton16.LoadingEnd()
        '
        'PlotToolBarButton17
        '
        Me.PlotToolBarButton17.LoadingBegin()
        Me.PlotToolBarButton17.Command = Iocomp.Types.PlotToolBarCommandStyle.Save
        Me.PlotToolBarButton17.ImageIndex = 11
        Me.PlotToolBarButton17.Name = "PlotToolBarButton17"
        Me.PlotToolBarButton17.ToolTipText = "Save"
        Me.PlotToolBarButton17.LoadingEnd()
        '
        'PlotToolBarButton18
        '
        Me.PlotToolBarButton18.LoadingBegin()
        Me.PlotToolBarButton18.Command = Iocomp.Types.PlotToolBarCommandStyle.None
        Me.PlotToolBarButton18.Enabled = False
        Me.PlotToolBarButton18.Name = "PlotToolBarButton18"
        Me.PlotToolBarButton18.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.PlotToolBarButton18.LoadingEnd()
        '
        'PlotToolBarButton19
        '
        Me.PlotToolBarButton19.LoadingBegin()
        Me.PlotToolBarButton19.Command = Iocomp.Types.PlotToolBarCommandStyle.Print
        Me.PlotToolBarButton19.ImageIndex = 12
        Me.PlotToolBarButton19.Name = "PlotToolBarButton19"
        Me.PlotToolBarButton19.ToolTipText = "Print"
        Me.PlotToolBarButton19.LoadingEnd()
        '
        'PlotToolBarButton20
        '
        Me.PlotToolBarButton20.LoadingBegin()
        Me.PlotToolBarButton20.Command = Iocomp.Types.PlotToolBarCommandStyle.Preview
        Me.PlotToolBarButton20.ImageIndex = 13
        Me.PlotToolBarButton20.Name = "PlotToolBarButton20"
        Me.PlotToolBarButton20.ToolTipText = "Preview"
        Me.PlotToolBarButton20.LoadingEnd()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveSetupFileToolStripMenuItem, Me.SetUpDeviceFromFileToolStripMenuItem, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'SaveSetupFileToolStripMenuItem
        '
        Me.SaveSetupFileToolStripMenuItem.Name = "SaveSetupFileToolStripMenuItem"
        Me.SaveSetupFileToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.SaveSetupFileToolStripMenuItem.Text = "Save Setup File"
        '
        'SetUpDeviceFromFileToolStripMenuItem
        '
        Me.SetUpDeviceFromFileToolStripMenuItem.Name = "SetUpDeviceFromFileToolStripMenuItem"
        Me.SetUpDeviceFromFileToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.SetUpDeviceFromFileToolStripMenuItem.Text = "Set Up Device From File"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(195, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintSaveConfigurationReportToolStripMenuItem, Me.SaveIFDiagnosticReportToolStripMenuItem})
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ReportsToolStripMenuItem.Text = "Reports"
        '
        'PrintSaveConfigurationReportToolStripMenuItem
        '
        Me.PrintSaveConfigurationReportToolStripMenuItem.Name = "PrintSaveConfigurationReportToolStripMenuItem"
        Me.PrintSaveConfigurationReportToolStripMenuItem.Size = New System.Drawing.Size(243, 22)
        Me.PrintSaveConfigurationReportToolStripMenuItem.Text = "Print/Save Configuration Report"
        '
        'SaveIFDiagnosticReportToolStripMenuItem
        '
        Me.SaveIFDiagnosticReportToolStripMenuItem.Name = "SaveIFDiagnosticReportToolStripMenuItem"
        Me.SaveIFDiagnosticReportToolStripMenuItem.Size = New System.Drawing.Size(243, 22)
        Me.SaveIFDiagnosticReportToolStripMenuItem.Text = "Save IF Diagnostic Report"
        '
        'FileToolStripMenuItem1
        '
        Me.FileToolStripMenuItem1.Name = "FileToolStripMenuItem1"
        Me.FileToolStripMenuItem1.Size = New System.Drawing.Size(32, 19)
        '
        'ReportsToolStripMenuItem1
        '
        Me.ReportsToolStripMenuItem1.Name = "ReportsToolStripMenuItem1"
        Me.ReportsToolStripMenuItem1.Size = New System.Drawing.Size(32, 19)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Enabled = False
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ReportsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(934, 24)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ssMessage, Me.ssModelLabel, Me.ssModel, Me.ssSerialNumberLabel, Me.ssSerialNumber, Me.ssIDLabel, Me.ssID, Me.ssPortLabel, Me.ssPort, Me.ssBaudLabel, Me.ssBaud})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 655)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(934, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ssMessage
        '
        Me.ssMessage.AutoSize = False
        Me.ssMessage.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ssMessage.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ssMessage.Name = "ssMessage"
        Me.ssMessage.Size = New System.Drawing.Size(440, 17)
        Me.ssMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ssModelLabel
        '
        Me.ssModelLabel.Name = "ssModelLabel"
        Me.ssModelLabel.Size = New System.Drawing.Size(53, 17)
        Me.ssModelLabel.Text = "   Model:"
        '
        'ssModel
        '
        Me.ssModel.AutoSize = False
        Me.ssModel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ssModel.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ssModel.Name = "ssModel"
        Me.ssModel.Size = New System.Drawing.Size(85, 17)
        '
        'ssSerialNumberLabel
        '
        Me.ssSerialNumberLabel.Name = "ssSerialNumberLabel"
        Me.ssSerialNumberLabel.Size = New System.Drawing.Size(28, 17)
        Me.ssSerialNumberLabel.Text = " SN:"
        '
        'ssSerialNumber
        '
        Me.ssSerialNumber.AutoSize = False
        Me.ssSerialNumber.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ssSerialNumber.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ssSerialNumber.Name = "ssSerialNumber"
        Me.ssSerialNumber.Size = New System.Drawing.Size(55, 17)
        '
        'ssIDLabel
        '
        Me.ssIDLabel.Name = "ssIDLabel"
        Me.ssIDLabel.Size = New System.Drawing.Size(24, 17)
        Me.ssIDLabel.Text = " ID:"
        '
        'ssID
        '
        Me.ssID.AutoSize = False
        Me.ssID.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ssID.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ssID.Name = "ssID"
        Me.ssID.Size = New System.Drawing.Size(23, 17)
        '
        'ssPortLabel
        '
        Me.ssPortLabel.Name = "ssPortLabel"
        Me.ssPortLabel.Size = New System.Drawing.Size(35, 17)
        Me.ssPortLabel.Text = " Port:"
        '
        'ssPort
        '
        Me.ssPort.AutoSize = False
        Me.ssPort.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ssPort.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ssPort.Name = "ssPort"
        Me.ssPort.Size = New System.Drawing.Size(50, 17)
        '
        'ssBaudLabel
        '
        Me.ssBaudLabel.Name = "ssBaudLabel"
        Me.ssBaudLabel.Size = New System.Drawing.Size(40, 17)
        Me.ssBaudLabel.Text = " Baud:"
        '
        'ssBaud
        '
        Me.ssBaud.AutoSize = False
        Me.ssBaud.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ssBaud.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.ssBaud.Name = "ssBaud"
        Me.ssBaud.Size = New System.Drawing.Size(55, 17)
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(934, 677)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(950, 715)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DQI 3"
        Me.TabControl1.ResumeLayout(False)
        Me.TabConfig.ResumeLayout(False)
        Me.TabConfig.PerformLayout()
        CType(Me.pbActivityIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabNumeric.ResumeLayout(False)
        Me.pnlNumeric.ResumeLayout(False)
        Me.pnlNumeric.PerformLayout()
        Me.TabGraphic.ResumeLayout(False)
        Me.TabGraphic.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
