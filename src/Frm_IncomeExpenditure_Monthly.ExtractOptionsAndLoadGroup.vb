' Event handlers on a monthly income and expenditure form toggle which ledger-selection panel is
' visible: grouped, exact name or containing text. They clear and refill each panel's lists
' through loader routines and drive the shared SelectAll and UnSelectAll helpers over each checked
' list. LoadGroup reads group names through an ADODB connection chosen by process bitness and
' lands them on a temporary worksheet via an Excel QueryTable. It then copies the name column
' through the clipboard and fills Cbo_LoadGroup, lst and MySource from those lines. Excel screen
' updating and alerts are off during the load and are switched back on along every exit path
' LoadGroup takes.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Reflection.Emit.Label
Imports System.Environment
Imports System.Runtime.InteropServices
Imports System.Xml.XPath
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Management

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' Any failure to open the help topic is swallowed, so the form stays usable.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "TransactionsDB.html")
        Catch ex As Exception
        End Try
    End Sub


    Private Sub Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_Select.CheckedChanged
        Try
            ' CheckedChanged fires on both checking and unchecking, so the voucher-type list is
            ' emptied and Ext_AllLedger is called each time either state is reached.
            Chk_Ext_VchType.Items.Clear()


            Ext_AllLedger()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged
        ' Unchecking happens when another radio button in the same container is picked, which
        ' brings the voucher-type list and its select-all box back.
        If Rb_Ext_All.Checked = True Then

            Chk_Ext_VchType.Visible = False
            Chk_Ext_SelectAll.Visible = False
        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Ext_SelectAll.Visible = True
        End If
    End Sub

    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.CheckedChanged
        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True
            ' The combo, the checked list and lst are emptied before the dialog opens, so
            ' LoadValidLedgerGroup starts from empty lists.
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            lst.Clear()
            If Rb_All_Ledgers.Checked = True Then
                ' DB_Ledgers_Status is assigned before the modal dialog opens: "All" when
                ' Rb_All_Ledgers is checked, "Expense" otherwise.
                DB_Ledgers_Status = "All"
            Else
                DB_Ledgers_Status = "Expense"
            End If
            Dim frm As New Frm_SelectLedgerBasedOnParent
            ' ShowDialog blocks until the dialog closes, so LoadValidLedgerGroup runs only after
            ' the user has finished with it.
            frm.ShowDialog()
            frm.Dispose()
            LoadValidLedgerGroup()
            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked = True Then
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            ' The placeholder is added before LoadValidLedger runs, so it sits at index 0 ahead of
            ' the loaded names.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            ' If nothing is selected, SelectedItem is Nothing and ToString throws; the Catch
            ' ignores it. The loop does not stop at the first match, so if "Rent" appears twice in
            ' Chk_SelectLedger, both entries are checked and selected.
            Dim Val As String = Cbo_LedgerName.SelectedItem.ToString

            For v = 0 To Chk_SelectLedger.Items.Count - 1
                If Val = Chk_SelectLedger.Items(v).ToString Then
                    Chk_SelectLedger.SetItemCheckState(v, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(v, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
        Try
            ' Setting SelectedIndex to 0 in LoadGroup also raises this event, so
            ' LoadValidLedgerGroup runs once the combo is filled.
            LoadValidLedgerGroup()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        ' The same checkbox-driven SelectAll/UnSelectAll pattern is repeated for each checked list
        ' on the form.
        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
        Else
            UnSelectAll(Chk_Grpledger)
        End If
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        Else
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub

    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.CheckedChanged
        If Rb_Containing.Checked = True Then
            Grp_Containing.Visible = True
            ' Switching to the containing panel resets its search text and results before EmpRow
            ' is called.
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()
            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False
            EmpRow()
        End If
    End Sub

    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        Else
            UnSelectAll(Chk_Containing)
        End If
    End Sub

    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        Try
            LoadContainsLedger()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Ext_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Ext_Par_Clear.Click
        Try
            Chk_Grpledger.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_Ext_OBCB_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Ext_OBCB.CheckedChanged
        If Chk_Ext_OBCB.Checked = True Then
        ElseIf Chk_Ext_OBCB.Checked = False Then

        End If
    End Sub

    Private Sub Ext_StrDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_StrDate.ValueChanged
        Try
            ' CDate throws on empty or unparsable period text, and the Catch then leaves
            ' Chk_Ext_OBCB unchanged. Otherwise, the box is unchecked as soon as either picker
            ' differs from its period text box. Because And does not short-circuit, both sides are
            ' always evaluated.
            If Ext_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then
            Else
                Chk_Ext_OBCB.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Ext_EndDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_EndDate.ValueChanged
        Try
            If Ext_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then
            Else
                Chk_Ext_OBCB.Checked = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Chk_Ext_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Ext_SelectAll.CheckedChanged
        Try
            If Chk_Ext_SelectAll.Checked = True Then
                SelectAll(Chk_Ext_VchType)
            Else
                UnSelectAll(Chk_Ext_VchType)
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "....Function for Loading Data...."
    ''' <summary>
    ''' Load Group names into the parent group list.
    ''' </summary>
    Private Sub LoadGroup()
        ' Screen updating and alerts are turned off so that adding sheets, selecting and deleting
        ' do not flicker or prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        STartProgressBar()
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        ' The placeholder at index 0 keeps the later SelectedIndex = 0 valid even when no group
        ' names are loaded.
        Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")
        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim Sql As String = Nothing
                Dim ODBCtable As String = Nothing
                Sql = "$Name as [Name]"
                ODBCtable = "Groups"
                Dim tDs As QueryTable
                Dim GCon As Object = Nothing
                Dim tRs As Object = Nothing
                Dim RecN As Integer
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and selects the
                    ' DSN matching that bitness. Any failure to create or open the connection
                    ' restores the Excel settings and returns early.
                    If IntPtr.Size = 4 Then
                        GCon = CreateObject("ADODB.Connection")
                        GCon.Open("DSN=TallyODBC_9000;")

                    ElseIf IntPtr.Size = 8 Then
                        GCon = CreateObject("ADODB.Connection")
                        GCon.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                RecN = 1
                Try
                    tRs = CreateObject("ADODB.Recordset")
                    ' A client-side cursor is used, and Open passes cursor type 1 (keyset) and
                    ' lock type 3 (optimistic), the standard ADO constant values.
                    tRs.CursorLocation = 3 'adUseClient

                    tRs.Open("Select " & Sql & " From  " & ODBCtable & "", GCon, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    GCon.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The added sheet becomes active, so DestSheet resolved through ActiveSheet.index
                ' is that new sheet. If renaming it to "Groups" fails, for example because the
                ' name is taken, the error is ignored and the default name stays.
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception

                End Try
                Dim DestSheet As Object = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
                tDs = DestSheet.QueryTables.Add(Connection:=tRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet

                Try
                    ' On a refresh failure, the temporary sheet is deleted and the exception is
                    ' rethrown to the outer Catch. The Finally block closes the connection on both
                    ' paths.
                    tDs.Refresh()
                Catch
                    TmpSheet.Delete()
                    Throw
                Finally
                    GCon.Close()
                End Try
                GCon = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    ' Any "$" is stripped from the header cells from A1 rightward. A1 is then
                    ' overwritten with "Name" anyway.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Sql = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                    ' Copying A2 down to the last contiguous cell puts the names on the clipboard
                    ' as NewLine-separated text. Quotes are then removed and the ends trimmed
                    ' before splitting.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim richTextBox1 As String = Clipboard.GetText
                    Try
                        richTextBox1 = richTextBox1.Replace("""", "").Trim
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    Try
                        ' With empty clipboard text, the combo keeps only its placeholder.
                        If richTextBox1 = Nothing Then
                        Else
                            Dim lines As String() = richTextBox1.Split(New String() {NewLine}, StringSplitOptions.None)
                            For Each line As String In lines
                                ' Duplicate and empty lines are skipped, so lst mirrors the combo
                                ' minus its placeholder. For example, lines "A", "B", "A", "" give
                                ' combo items placeholder, A, B and lst A, B.
                                If Cbo_LoadGroup.Items.Contains(line) Then
                                Else
                                    If line = Nothing Then
                                    Else
                                        Cbo_LoadGroup.Items.Add(line)
                                        lst.Add(line)
                                    End If
                                End If
                            Next
                            Try
                                ' The de-duplicated names also feed the combo's suggest-and-append
                                ' autocomplete.
                                MySource.AddRange(lst.ToArray())
                                Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                                Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try


                        End If
                        Cbo_LoadGroup.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected and then deleted as the selected sheet. With
                    ' DisplayAlerts off, Excel asks for no confirmation.
                    TmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    ' Any failure while reading the sheet removes the temporary sheet, shows the
                    ' message and restores the Excel settings.
                    EndProgressBar()
                    DeleteTempSheet(TmpSheet)
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try
        End If
        ' This point is reached after the All-ledgers branch or when that branch is skipped. The
        ' early returns restore both settings themselves.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
#End Region

End Class
