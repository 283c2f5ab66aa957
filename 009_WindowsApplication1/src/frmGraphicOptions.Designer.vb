<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGraphicOptions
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGraphicOptions))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtXAxisSpan = New System.Windows.Forms.TextBox()
        Me.lblXAxisSpanUnit = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtXAxisInterval = New System.Windows.Forms.TextBox()
        Me.lblXAxisIntervalUnit = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboXAxisUnit = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbDateAndTime = New System.Windows.Forms.RadioButton()
        Me.rbElapsedTime = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbBackgroundColorBlack = New System.Windows.Forms.RadioButton()
        Me.rbBackgroundColorWhite = New System.Windows.Forms.RadioButton()
        Me.chkEnableDataMarkers = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(227, 266)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "X Axis"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtXAxisSpan)
        Me.GroupBox3.Controls.Add(Me.lblXAxisSpanUnit)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.txtXAxisInterval)
        Me.GroupBox3.Controls.Add(Me.lblXAxisIntervalUnit)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.cboXAxisUnit)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 109)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 147)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "X Axis Scaling Options"
        '
        'txtXAxisSpan
        '
        Me.txtXAxisSpan.Location = New System.Drawing.Point(70, 102)
        Me.txtXAxisSpan.Name = "txtXAxisSpan"
        Me.txtXAxisSpan.Size = New System.Drawing.Size(56, 20)
        Me.txtXAxisSpan.TabIndex = 7
        '
        'lblXAxisSpanUnit
        '
        Me.lblXAxisSpanUnit.AutoSize = True
        Me.lblXAxisSpanUnit.Location = New System.Drawing.Point(132, 109)
        Me.lblXAxisSpanUnit.Name = "lblXAxisSpanUnit"
        Me.lblXAxisSpanUnit.Size = New System.Drawing.Size(47, 13)
        Me.lblXAxisSpanUnit.TabIndex = 6
        Me.lblXAxisSpanUnit.Text = "seconds"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(22, 109)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Span"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtXAxisInterval
        '
        Me.txtXAxisInterval.Location = New System.Drawing.Point(70, 76)
        Me.txtXAxisInterval.Name = "txtXAxisInterval"
        Me.txtXAxisInterval.Size = New System.Drawing.Size(56, 20)
        Me.txtXAxisInterval.TabIndex = 4
        '
        'lblXAxisIntervalUnit
        '
        Me.lblXAxisIntervalUnit.AutoSize = True
        Me.lblXAxisIntervalUnit.Location = New System.Drawing.Point(132, 83)
        Me.lblXAxisIntervalUnit.Name = "lblXAxisIntervalUnit"
        Me.lblXAxisIntervalUnit.Size = New System.Drawing.Size(47, 13)
        Me.lblXAxisIntervalUnit.TabIndex = 3
        Me.lblXAxisIntervalUnit.Text = "seconds"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(22, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Interval"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "X axis unit"
        '
        'cboXAxisUnit
        '
        Me.cboXAxisUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXAxisUnit.FormattingEnabled = True
        Me.cboXAxisUnit.Items.AddRange(New Object() {"seconds", "minutes", "hours", "days"})
        Me.cboXAxisUnit.Location = New System.Drawing.Point(87, 33)
        Me.cboXAxisUnit.Name = "cboXAxisUnit"
        Me.cboXAxisUnit.Size = New System.Drawing.Size(90, 21)
        Me.cboXAxisUnit.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbDateAndTime)
        Me.GroupBox2.Controls.Add(Me.rbElapsedTime)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 19)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 84)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "X Axis Type"
        '
        'rbDateAndTime
        '
        Me.rbDateAndTime.AutoSize = True
        Me.rbDateAndTime.Location = New System.Drawing.Point(55, 51)
        Me.rbDateAndTime.Name = "rbDateAndTime"
        Me.rbDateAndTime.Size = New System.Drawing.Size(91, 17)
        Me.rbDateAndTime.TabIndex = 1
        Me.rbDateAndTime.TabStop = True
        Me.rbDateAndTime.Text = "Date and time"
        Me.rbDateAndTime.UseVisualStyleBackColor = True
        '
        'rbElapsedTime
        '
        Me.rbElapsedTime.AutoSize = True
        Me.rbElapsedTime.Location = New System.Drawing.Point(55, 28)
        Me.rbElapsedTime.Name = "rbElapsedTime"
        Me.rbElapsedTime.Size = New System.Drawing.Size(85, 17)
        Me.rbElapsedTime.TabIndex = 0
        Me.rbElapsedTime.TabStop = True
        Me.rbElapsedTime.Text = "Elapsed time"
        Me.rbElapsedTime.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Controls.Add(Me.chkEnableDataMarkers)
        Me.GroupBox4.Location = New System.Drawing.Point(255, 17)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(226, 158)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Settings"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbBackgroundColorBlack)
        Me.GroupBox5.Controls.Add(Me.rbBackgroundColorWhite)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 62)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(200, 85)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Background Color"
        '
        'rbBackgroundColorBlack
        '
        Me.rbBackgroundColorBlack.AutoSize = True
        Me.rbBackgroundColorBlack.Location = New System.Drawing.Point(74, 54)
        Me.rbBackgroundColorBlack.Name = "rbBackgroundColorBlack"
        Me.rbBackgroundColorBlack.Size = New System.Drawing.Size(52, 17)
        Me.rbBackgroundColorBlack.TabIndex = 1
        Me.rbBackgroundColorBlack.TabStop = True
        Me.rbBackgroundColorBlack.Text = "Black"
        Me.rbBackgroundColorBlack.UseVisualStyleBackColor = True
        '
        'rbBackgroundColorWhite
        '
        Me.rbBackgroundColorWhite.AutoSize = True
        Me.rbBackgroundColorWhite.Location = New System.Drawing.Point(74, 31)
        Me.rbBackgroundColorWhite.Name = "rbBackgroundColorWhite"
        Me.rbBackgroundColorWhite.Size = New System.Drawing.Size(53, 17)
        Me.rbBackgroundColorWhite.TabIndex = 0
        Me.rbBackgroundColorWhite.TabStop = True
        Me.rbBackgroundColorWhite.Text = "White"
        Me.rbBackgroundColorWhite.UseVisualStyleBackColor = True
        '
        'chkEnableDataMarkers
        '
        Me.chkEnableDataMarkers.AutoSize = True
        Me.chkEnableDataMarkers.Location = New System.Drawing.Point(17, 28)
        Me.chkEnableDataMarkers.Name = "chkEnableDataMarkers"
        Me.chkEnableDataMarkers.Size = New System.Drawing.Size(123, 17)
        Me.chkEnableDataMarkers.TabIndex = 0
        Me.chkEnableDataMarkers.Text = "Enable data markers"
        Me.chkEnableDataMarkers.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(286, 245)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(385, 245)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmGraphicOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(497, 287)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGraphicOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Graph Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtXAxisSpan As System.Windows.Forms.TextBox
    Friend WithEvents lblXAxisSpanUnit As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtXAxisInterval As System.Windows.Forms.TextBox
    Friend WithEvents lblXAxisIntervalUnit As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboXAxisUnit As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDateAndTime As System.Windows.Forms.RadioButton
    Friend WithEvents rbElapsedTime As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbBackgroundColorBlack As System.Windows.Forms.RadioButton
    Friend WithEvents rbBackgroundColorWhite As System.Windows.Forms.RadioButton
    Friend WithEvents chkEnableDataMarkers As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
