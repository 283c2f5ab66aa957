' Builds and edits a table of device command values shown in TreeList1, and opens a help dialog.
' The table is filled in one of two ways: by asking the device over comPort for each configurable
' command, or by copying values already held in the iq object. Both ways empty the command value
' table in db first and then add one record per kept command. Editing is gated by the third column
' of the focused node. When an editor opens, its starting value, node and column are saved to form
' fields, and pressing Enter sets enterKeyPressed for later handling.
Imports System.Threading
Imports System.IO.Ports
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.Utils

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------------------
    ' procedure : TreeList1_ShowingEditor
    ' purpose   : Occurs before the editor is shown, and thus allows to prohibit editing by
    '             setting e.Cancel to true.
    '---------------------------------------------------------------------------------------
    Private Sub TreeList1_ShowingEditor(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TreeList1.ShowingEditor
        ' The editor is cancelled when the focused node's third column (index 2) holds "Read-only"
        ' or is empty, so those rows cannot be edited.
        Dim tree As TreeList = CType(sender, TreeList)
        If tree.FocusedNode.GetValue(2) = "Read-only" Or
           tree.FocusedNode.GetValue(2) = "" Then
            e.Cancel = True
        End If
    End Sub

    '---------------------------------------------------------------------------------------
    ' procedure : TreeList1_ShownEditor
    ' purpose   : This event is fired up when an editor is shown.
    '             Also, the TreeList allows to obtain the ActiveEditor, which leads to
    '             certain tasks. In particular, we just have to make some data to be
    '             available to KeyDown event. Saving the initial value and bounded row
    '             for further analysis.
    '---------------------------------------------------------------------------------------
    Private Sub TreeList1_ShownEditor(sender As Object, e As EventArgs) Handles TreeList1.ShownEditor

        Try

            If TreeList1.ActiveEditor IsNot Nothing Then
                ' These form fields hold the value before editing and the row and column it
                ' belongs to, so other handlers can compare or restore them after the edit.
                originalCellValue = TreeList1.ActiveEditor.EditValue
                node = TreeList1.FocusedNode
                column = TreeList1.FocusedColumn
                ' Removing the handler before adding it keeps ActiveEditor_KeyDown attached once,
                ' even if the same editor control is shown again.
                RemoveHandler CType(TreeList1.ActiveEditor, System.Windows.Forms.Control).KeyDown, AddressOf ActiveEditor_KeyDown
                AddHandler CType(TreeList1.ActiveEditor, System.Windows.Forms.Control).KeyDown, AddressOf ActiveEditor_KeyDown
            End If
        Catch exData As Exception
            MsgBox("TreeList1_ShownEditor(): " + exData.Message)
            clsGlobal.AppendToErrorLog("TreeList1_ShownEditor(): " + exData.Message)
        End Try

    End Sub

    '---------------------------------------------------------------------------------------
    ' procedure : ActiveEditor_KeyDown
    ' purpose   : If the user moves the focus away from the edited cell by pressing 
    '             ENTER, the default handling occurs and the edit value is sent to a cell
    '             value. The focus then moves to the next node.
    '---------------------------------------------------------------------------------------
    Private Sub ActiveEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Enter AndAlso
           TreeList1.ActiveEditor IsNot Nothing Then
            ' The flag tells other handlers that the edit ended by Enter. MoveNext then commits
            ' the edit and moves focus to the next node.
            enterKeyPressed = True
            TreeList1.MoveNext()
        End If
    End Sub

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnConfigHelp.Click
        ' The dialog is shown modally and disposed once it closes, because ShowDialog does not
        ' dispose the form itself.
        Dim frmHelp As Form = New diaHelp("ConfigHelp")
        frmHelp.ShowDialog()
        frmHelp.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True when every command was handled and False after any exception, which is shown in
    ''' a message box and written to the error log.
    ''' </summary>
    Public Function InitializeCommandValuesTableByQuery() As Boolean

        Dim commandName As String
        Dim descript As String
        Dim value As String = ""
        Dim n As Integer = 0

        Try

            ' The table is cleared before filling, so it only ever holds this query's results and
            ' no earlier records.
            db.OpenCommandValueTable(databaseFilename)
            db.ClearCommandValueTable()

            For n = 0 To db.Database.CommandCount - 1

                ' Command must be configurable
                commandName = db.Database.Commands(n).CommandName.ToUpper
                ' Only commands listed in the first command group are kept. BR1 to BR4 are then
                ' skipped, and BR alone stands for the baud rate.
                If cmdGroups(0).Commands.Contains(commandName) = True Then

                    ' Remove commands not needed by IQDeviceCmd for config
                    If commandName <> "BR1" And commandName <> "BR2" And commandName <> "BR3" And commandName <> "BR4" Then

                        descript = db.Database.Commands(n).CommandDescription
                        If commandName = "BR" Then
                            ' BR is not read from the port. The device's current BaudRate is
                            ' stored instead.
                            value = device.BaudRate.ToString.Trim()
                            db.AddRecordToCommandValueDatabase(commandName, descript, device.BaudRate.ToString)
                        Else
                            ' Each remaining command is read from the device. An empty reply adds
                            ' no record, so that command is missing from the table.
                            value = comPort.GetParameter(commandName)
                            If value <> "" Then
                                db.AddRecordToCommandValueDatabase(commandName, descript, value.TrimEnd)
                            End If
                        End If
                    End If
                End If

                ' DoEvents keeps the form responsive while the port is queried command by command.
                Application.DoEvents()
            Next

            InitializeCommandValuesTableByQuery = True

        Catch exData As Exception

            MsgBox("InitializeCommandValuesTableByQuery(): " + exData.Message)
            clsGlobal.AppendToErrorLog("InitializeCommandValuesTableByQuery(): " + exData.Message)
            InitializeCommandValuesTableByQuery = False

        Finally
            ' Closing in Finally runs after both success and failure, so the table is released
            ' even when a query throws.
            db.CloseCommandValueTable()
        End Try

    End Function

    Public Function InitializeCommandValuesTableByIQ() As Boolean

        Dim commandName As String
        Dim descript As String
        Dim value As String = ""
        Dim n As Integer = 0

        Try
            db.OpenCommandValueTable(databaseFilename)
            db.ClearCommandValueTable()

            ' Unlike the query version, values come from iq's stored commands, and no device is
            ' read here.
            For n = 0 To iq.IQCommandCount - 1

                ' Command must be configurable
                commandName = iq.Database.Commands(n).CommandName.ToUpper
                If cmdGroups(0).Commands.Contains(commandName) = True Then

                    ' Remove commands not needed by IQDeviceCmd for config
                    If commandName <> "BR2" And commandName <> "BR3" And commandName <> "BR4" And
                       commandName <> "IA2" Then

                        ' Here BR2 to BR4 and IA2 are skipped, while BR1 is kept, which differs
                        ' from the port-query filter.
                        descript = iq.Database.Commands(n).CommandDescription
                        If commandName = "BR" Then
                            value = device.BaudRate.ToString.Trim()
                            db.AddRecordToCommandValueDatabase("BR", descript, value)
                        ElseIf commandName = "TH" Then
                            value = iq.Database.Commands(n).Value.TrimEnd()
                            ' When a TH value contains "(OFF)", its last five characters are
                            ' removed, the length of "(OFF)". For example, "25(OFF)" is stored as
                            ' "25".
                            If value.Contains("(OFF)") = True Then
                                value = value.Substring(0, value.Length - 5)
                            End If
                            db.AddRecordToCommandValueDatabase(commandName, descript, value)
                        ElseIf commandName = "GR" Then

                            db.AddRecordToCommandValueDatabase(commandName, descript, iq.Database.Commands(n).Value.TrimEnd())

                        Else
                            db.AddRecordToCommandValueDatabase(commandName, descript, iq.Database.Commands(n).Value.TrimEnd())
                        End If
                    End If
                End If

                Application.DoEvents()
            Next

            ' The table is closed here on success only. The Catch block below does not close it.
            db.CloseCommandValueTable()
            InitializeCommandValuesTableByIQ = True

        Catch exData As Exception

            MsgBox("InitializeCommandValuesTableByIQ(): " + exData.Message)
            clsGlobal.AppendToErrorLog("InitializeCommandValuesTableByIQ(): " + exData.Message)
            InitializeCommandValuesTableByIQ = False

        End Try
    End Function

    Private Sub UpdateCommandValueTable(ByVal command As String, ByVal value As String)

        Dim rc As Boolean

        Try
            db.OpenCommandValueTable(databaseFilename)
            ' The table is opened and closed around each single update, so every call is
            ' independent of the others.
            rc = db.UpdateCommandValueRecord(command, value)
            db.CloseCommandValueTable()

        Catch exData As Exception
            MsgBox("UpdateCommandValueTable(): " + exData.Message)
            clsGlobal.AppendToErrorLog("UpdateCommandValueTable(): " + exData.Message)
        End Try

    End Sub
    Private Function QueryCommandValueTable(ByVal command As String, ByRef value As String, Optional ByRef description As String = "", Optional ByVal quiet As Boolean = False) As Boolean

        Dim rc As Boolean

        Try
            db.OpenCommandValueTable(databaseFilename)
            ' On success, value and description are filled through ByRef. The quiet flag is passed
            ' on to db unchanged.
            rc = db.QueryCommandValueTable(command, value, description, quiet)
            db.CloseCommandValueTable()

            ' The result mirrors db's return value. An exception also gives False, after a message
            ' box and an error-log entry.
            If rc = True Then
                Return True
            Else
                Return False
            End If

        Catch exData As Exception

            MsgBox("QueryCommandValueTable(): " + exData.Message)
            clsGlobal.AppendToErrorLog("QueryCommandValueTable(): " + exData.Message)
            Return False

        End Try

    End Function

End Class
