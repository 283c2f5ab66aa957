Imports System.IO
Imports System.IO.Ports
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports System.Drawing.Drawing2D


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form is disposed even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only when Dispose is called explicitly, not from a
            ' finalizer. It may be Nothing, so it is checked before use.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PlotToolBarButton18 As Iocomp.Classes.PlotToolBarButton
    Friend WithEvents PlotToolBarButton19 As Iocomp.Classes.PlotToolBarButton
    Friend WithEvents PlotToolBarButton20 As Iocomp.Classes.PlotToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pbActivityIndicator As System.Windows.Forms.PictureBox
    Friend WithEvents btnGraphicClear As System.Windows.Forms.Button
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn4 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents FileToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSetupFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetUpDeviceFromFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintSaveConfigurationReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveIFDiagnosticReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ssMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssModelLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssModel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssSerialNumberLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssSerialNumber As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssIDLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssPortLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssPort As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssBaudLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ssBaud As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnGraphicResume As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ''' <summary>
    ''' These values are meant to match the order of pages in TabControl1, so reordering the tab
    ''' pages means renumbering these constants.
    ''' </summary>
    Const TAB_CONFIGURATION As Integer = 0        'configuration tab
    Const TAB_NUMERIC As Integer = 1              'numeric display tab
    Const TAB_GRAPHIC As Integer = 2              'graphic display tab
    Const TAB_TERMINAL As Integer = 3             'terminal tab

    'Conversion from .Net ticks to various other time units (1 Tick = 100ns)
    Const TICKS_PER_SECOND As Long = 1000 * 1000 * 10
    ''' <summary>
    ''' These are Doubles so that dividing by them keeps fractions. SECONDS_PER_HOUR works out to
    ''' 3600 and SECONDS_PER_DAY to 86400. For example, 36,000,000,000 ticks / TICKS_PER_SECOND =
    ''' 3600 seconds, and 3600 / SECONDS_PER_HOUR = 1.0 hour.
    ''' </summary>
    Const SECONDS_PER_MINUTE As Double = 60.0
    Const SECONDS_PER_HOUR As Double = 60.0 * SECONDS_PER_MINUTE
    Const SECONDS_PER_DAY As Double = 24.0 * SECONDS_PER_HOUR

    ''' <summary>
    ''' These are column positions in TreeList1. They must stay in step with the order of its
    ''' columns.
    ''' </summary>
    Const COMMAND_COLUMN As Integer = 0
    Const RANGE_COLUMN As Integer = 2
    Const VALUE_COLUMN As Integer = 3

    Dim dgvInitializing As Boolean  'used by dgvParameters to determine if the datagrid is initializing

    Dim databaseFilename As String    'get the filename that contains the device database records

    Dim setupFilePath As String     'XML Setup file path name
    Dim IFReportPath As String      'IF Diagnostic Report file path name

    Public logFilePath As String        'log file path name (must be public if log file is to be used outside of this class)
    ''' <summary>
    ''' The log writer is not added to components, so the Dispose method above does not close or
    ''' flush it. Whoever opens it must close it.
    ''' </summary>
    Dim lsw As StreamWriter             'stream writer for log file

    Dim cmdGroups() As DeviceDatabase.DQCommandGroup    'table of command groups

    Dim originalCellValue As String ' This variable holds the original value that was in the cell, prior to the edit.
    Dim node As TreeListNode
    Dim column As TreeListColumn

End Class
