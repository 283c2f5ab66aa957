<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDetectDevices
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.cboPorts = New System.Windows.Forms.ComboBox()
        Me.lblMaxDevices = New System.Windows.Forms.Label()
        Me.nudMaxDevices = New System.Windows.Forms.NumericUpDown()
        Me.btnFind = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lvDevices = New System.Windows.Forms.ListView()
        Me.colID = New System.Windows.Forms.ColumnHeader()
        Me.colModel = New System.Windows.Forms.ColumnHeader()
        Me.colSerialNumber = New System.Windows.Forms.ColumnHeader()
        Me.colFirmware = New System.Windows.Forms.ColumnHeader()
        Me.colType = New System.Windows.Forms.ColumnHeader()
        Me.colBaud = New System.Windows.Forms.ColumnHeader()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        CType(Me.nudMaxDevices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(12, 18)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(63, 16)
        Me.lblPort.Text = "Serial port"
        '
        'cboPorts
        '
        Me.cboPorts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPorts.Location = New System.Drawing.Point(130, 14)
        Me.cboPorts.Name = "cboPorts"
        Me.cboPorts.Size = New System.Drawing.Size(110, 24)
        Me.cboPorts.TabIndex = 0
        '
        'lblMaxDevices
        '
        Me.lblMaxDevices.AutoSize = True
        Me.lblMaxDevices.Location = New System.Drawing.Point(12, 50)
        Me.lblMaxDevices.Name = "lblMaxDevices"
        Me.lblMaxDevices.Size = New System.Drawing.Size(104, 16)
        Me.lblMaxDevices.Text = "Devices in loop"
        '
        'nudMaxDevices
        '
        Me.nudMaxDevices.Location = New System.Drawing.Point(130, 46)
        Me.nudMaxDevices.Maximum = New Decimal(New Integer() {98, 0, 0, 0})
        Me.nudMaxDevices.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.nudMaxDevices.Name = "nudMaxDevices"
        Me.nudMaxDevices.Size = New System.Drawing.Size(60, 22)
        Me.nudMaxDevices.TabIndex = 1
        Me.nudMaxDevices.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(270, 12)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(120, 28)
        Me.btnFind.TabIndex = 2
        Me.btnFind.Text = "Find Devices"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(400, 12)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(90, 28)
        Me.btnStop.TabIndex = 3
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(12, 80)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(596, 24)
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvDevices
        '
        Me.lvDevices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colID, Me.colModel, Me.colSerialNumber, Me.colFirmware, Me.colType, Me.colBaud})
        Me.lvDevices.FullRowSelect = True
        Me.lvDevices.HideSelection = False
        Me.lvDevices.Location = New System.Drawing.Point(12, 114)
        Me.lvDevices.MultiSelect = False
        Me.lvDevices.Name = "lvDevices"
        Me.lvDevices.Size = New System.Drawing.Size(596, 190)
        Me.lvDevices.TabIndex = 4
        Me.lvDevices.UseCompatibleStateImageBehavior = False
        Me.lvDevices.View = System.Windows.Forms.View.Details
        '
        'colID
        '
        Me.colID.Text = "ID"
        Me.colID.Width = 50
        '
        'colModel
        '
        Me.colModel.Text = "Model"
        Me.colModel.Width = 130
        '
        'colSerialNumber
        '
        Me.colSerialNumber.Text = "Serial number"
        Me.colSerialNumber.Width = 120
        '
        'colFirmware
        '
        Me.colFirmware.Text = "Firmware"
        Me.colFirmware.Width = 90
        '
        'colType
        '
        Me.colType.Text = "Type"
        Me.colType.Width = 90
        '
        'colBaud
        '
        Me.colBaud.Text = "Baud"
        Me.colBaud.Width = 90
        '
        'btnOpen
        '
        Me.btnOpen.Enabled = False
        Me.btnOpen.Location = New System.Drawing.Point(388, 316)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(120, 28)
        Me.btnOpen.TabIndex = 5
        Me.btnOpen.Text = "Open Device"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(518, 316)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(90, 28)
        Me.btnExit.TabIndex = 6
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'frmDetectDevices
        '
        Me.AcceptButton = Me.btnFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 356)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.lvDevices)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.nudMaxDevices)
        Me.Controls.Add(Me.lblMaxDevices)
        Me.Controls.Add(Me.cboPorts)
        Me.Controls.Add(Me.lblPort)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmDetectDevices"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Start-up Window"
        CType(Me.nudMaxDevices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents cboPorts As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaxDevices As System.Windows.Forms.Label
    Friend WithEvents nudMaxDevices As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lvDevices As System.Windows.Forms.ListView
    Friend WithEvents colID As System.Windows.Forms.ColumnHeader
    Friend WithEvents colModel As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFirmware As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colBaud As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
End Class
