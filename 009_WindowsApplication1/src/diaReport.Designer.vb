<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(diaReport))
        Me.rtbReport = New System.Windows.Forms.RichTextBox()
        Me.btnPrintReport = New System.Windows.Forms.Button()
        Me.btnSaveReport = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.lblSpaces = New System.Windows.Forms.Label()
        Me.lblLines = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtbReport
        '
        Me.rtbReport.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbReport.Location = New System.Drawing.Point(12, 12)
        Me.rtbReport.Name = "rtbReport"
        Me.rtbReport.ReadOnly = True
        Me.rtbReport.Size = New System.Drawing.Size(670, 631)
        Me.rtbReport.TabIndex = 0
        Me.rtbReport.Text = ""
        '
        'btnPrintReport
        '
        Me.btnPrintReport.Location = New System.Drawing.Point(198, 661)
        Me.btnPrintReport.Name = "btnPrintReport"
        Me.btnPrintReport.Size = New System.Drawing.Size(122, 40)
        Me.btnPrintReport.TabIndex = 1
        Me.btnPrintReport.Text = "Print Report"
        Me.btnPrintReport.UseVisualStyleBackColor = True
        '
        'btnSaveReport
        '
        Me.btnSaveReport.Location = New System.Drawing.Point(377, 661)
        Me.btnSaveReport.Name = "btnSaveReport"
        Me.btnSaveReport.Size = New System.Drawing.Size(122, 40)
        Me.btnSaveReport.TabIndex = 2
        Me.btnSaveReport.Text = "Save Report"
        Me.btnSaveReport.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rtbReport)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(696, 649)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'SaveFileDialog1
        '
        '
        'lblSpaces
        '
        Me.lblSpaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSpaces.Location = New System.Drawing.Point(608, 688)
        Me.lblSpaces.Name = "lblSpaces"
        Me.lblSpaces.Size = New System.Drawing.Size(74, 15)
        Me.lblSpaces.TabIndex = 4
        Me.lblSpaces.Visible = False
        '
        'lblLines
        '
        Me.lblLines.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLines.Location = New System.Drawing.Point(608, 661)
        Me.lblLines.Name = "lblLines"
        Me.lblLines.Size = New System.Drawing.Size(74, 15)
        Me.lblLines.TabIndex = 5
        Me.lblLines.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(545, 661)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Lines"
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(545, 688)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Blanks"
        Me.Label4.Visible = False
        '
        'diaReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 713)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblLines)
        Me.Controls.Add(Me.lblSpaces)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSaveReport)
        Me.Controls.Add(Me.btnPrintReport)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuration Report"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtbReport As System.Windows.Forms.RichTextBox
    Friend WithEvents btnPrintReport As System.Windows.Forms.Button
    Friend WithEvents btnSaveReport As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblSpaces As System.Windows.Forms.Label
    Friend WithEvents lblLines As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
