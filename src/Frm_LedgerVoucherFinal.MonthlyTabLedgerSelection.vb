' Event handlers in this part of the form drive the ledger and voucher-type pickers: radio buttons
' show one filter panel at a time and fill its lists, and select-all boxes check or clear whole
' lists. The group path first stores the ledger filter and primary group in DB_Ledgers_Status and
' DB_PriGrp_Name. It then shows a modal Frm_SelectLedgerBasedOnParent dialog and loads groups only
' if Close_LoadingBox is not "Close". LoadVchType2 fills the voucher-type list by querying Tally
' over ODBC into a scratch Excel sheet, reading column A back through the clipboard and deleting
' the sheet.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Excel
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The group handler reads these four controls: the two radio buttons pick DB_Ledgers_Status,
    ''' and the check box and combo pick DB_PriGrp_Name.
    ''' </summary>
    Friend WithEvents Rb_Exp_ledger1 As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_All_Ledger1 As System.Windows.Forms.RadioButton
    Friend WithEvents Cb_PrimaryGroupList1 As System.Windows.Forms.ComboBox
    Friend WithEvents Chk_PrimaryGroup1 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' This handler and the next one set the same two controls, Chk_Ext_VchType2 and
    ''' Chk_Vch_SelectAll2, in opposite ways, so the voucher-type list shows only while specific
    ''' vouchers are chosen.
    ''' </summary>
    Private Sub Rb_Ext_All2_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All2.CheckedChanged
        If Rb_Ext_All2.Checked = True Then
            Chk_Ext_VchType2.Visible = False
            Chk_Vch_SelectAll2.Visible = False
        ElseIf Rb_Ext_All2.Checked = False Then
            Chk_Ext_VchType2.Visible = True
            Chk_Vch_SelectAll2.Visible = True
        End If
    End Sub
    Private Sub Rb_SpecificVch2_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SpecificVch2.CheckedChanged
        If Rb_SpecificVch2.Checked = True Then
            Chk_Ext_VchType2.Visible = True
            Chk_Vch_SelectAll2.Visible = True
            ' This runs on each change to checked, so the voucher-type list is refilled every time
            ' this option is picked.
            SpecificVchTypeIn_MonthlyTab()
        ElseIf Rb_SpecificVch2.Checked = False Then
            Chk_Ext_VchType2.Visible = False
            Chk_Vch_SelectAll2.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' This is wired to Click rather than CheckedChanged, so clicking an already checked button
    ''' reloads the group list and shows the dialog again.
    ''' </summary>
    Private Sub Rb_Group2_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group2.Click
        If Rb_Group2.Checked = True Then
            Grp_Grouped2.Visible = True
            Cbo_LoadGroup2.Items.Clear()
            Chk_Grpledger2.Items.Clear()
            ' If none of the three radio buttons is checked, DB_Ledgers_Status keeps its previous
            ' value.
            If Rb_All_Ledger1.Checked = True Then
                DB_Ledgers_Status = "All"
            ElseIf Rb_Exp_ledger1.Checked = True Then
                DB_Ledgers_Status = "Expense"
            ElseIf Rb_Monthly_Revenue.Checked = True Then
                DB_Ledgers_Status = "Revenue"

            End If
            ' An item must be selected when the box is checked; otherwise the user is asked to
            ' pick one. With the box unchecked, DB_PriGrp_Name keeps its previous
            ' value.
            If Chk_PrimaryGroup1.Checked = True Then
                If Cb_PrimaryGroupList1.SelectedItem Is Nothing Then
                    MessageBox.Show("Please select a Primary Group.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                DB_PriGrp_Name = Cb_PrimaryGroupList1.SelectedItem.ToString
            End If
            ' ShowDialog blocks until the dialog closes, and the form is disposed straight after
            ' it; Close_LoadingBox is read only once the dialog has gone.
            Dim DB_Ledger = New Frm_SelectLedgerBasedOnParent()
            DB_Ledger.ShowDialog()
            DB_Ledger.Dispose()
            If (Close_LoadingBox = "Close") Then
            Else
                LoadValidLedgerGroup2()
            End If
            ' The other two filter panels are hidden so that only the grouped panel is visible.
            Grp_Equal2.Visible = False
            Grp_Containing2.Visible = False
            EndProgressBar()
        End If
    End Sub
    Private Sub Rb_Ledger2_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger2.Click
        If Rb_Ledger2.Checked = True Then
            Grp_Equal2.Visible = True
            Cbo_LedgerName2.Items.Clear()
            Chk_SelectLedger2.Items.Clear()
            ' The prompt goes in as the first item before the ledgers, so the combo opens on it;
            ' no entry in Chk_SelectLedger2 matches it, so choosing it checks nothing.
            Cbo_LedgerName2.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger2()
            Grp_Grouped2.Visible = False
            Grp_Containing2.Visible = False
        End If
    End Sub
    Private Sub Rb_Containing2_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing2.Click
        If Rb_Containing2.Checked = True Then
            Grp_Containing2.Visible = True
            ' The search text and earlier matches are cleared, so a new containing search starts
            ' empty.
            Txt_Containing2.Text = ""
            Chk_Containing2.Items.Clear()
            Grp_Grouped2.Visible = False
            Grp_Equal2.Visible = False
            EmpRow()
        End If
    End Sub
    ''' <summary>
    ''' LoadContainsLedger2 reports its own load errors, so this Catch shows nothing.
    ''' </summary>
    Private Sub Btn_LoadLedger2_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger2.Click
        Try
            LoadContainsLedger2()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each new group choice reloads the ledger list, and errors are dropped by the empty Catch.
    ''' </summary>
    Private Sub Cbo_LoadGroup2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup2.SelectedIndexChanged
        Try
            LoadValidLedgerGroup2()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_Grpledger2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_Grpledger2.SelectedIndexChanged
        If Chk_Grpledger2.CheckedItems.Count > 1 Then
        ElseIf Chk_Grpledger2.CheckedItems.Count = 1 Then

        End If
    End Sub

    ''' <summary>
    ''' Unchecking the select-all box clears every item in the list, including items the user
    ''' checked by hand.
    ''' </summary>
    Private Sub Chk_GrpSelectAll2_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll2.CheckedChanged
        If Chk_GrpSelectAll2.Checked = True Then
            SelectAll(Chk_Grpledger2)
            If Chk_Grpledger2.CheckedItems.Count > 1 Then
            ElseIf Chk_Grpledger2.CheckedItems.Count = 1 Then
            End If
        Else
            UnSelectAll(Chk_Grpledger2)
            If Chk_Grpledger2.CheckedItems.Count > 1 Then

            ElseIf Chk_Grpledger2.CheckedItems.Count = 1 Then

            ElseIf Chk_Grpledger2.CheckedItems.Count = 0 Then

            End If
        End If
    End Sub

    Private Sub Cbo_LedgerName2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName2.SelectedIndexChanged
        Try
            Dim Ledger2 As String
            ' With nothing selected, SelectedItem is Nothing, so ToString throws and the empty
            ' Catch ends the handler with no change.
            Ledger2 = Cbo_LedgerName2.SelectedItem.ToString
            ' Every item whose text equals the chosen ledger is checked and selected, and nothing
            ' is unchecked, so earlier choices stay checked.
            For int As Integer = 0 To Chk_SelectLedger2.Items.Count - 1
                If Ledger2 = Chk_SelectLedger2.Items(int).ToString Then
                    Chk_SelectLedger2.SetItemCheckState(int, CheckState.Checked)
                    Chk_SelectLedger2.SetSelected(int, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_SelectLedger2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_SelectLedger2.SelectedIndexChanged
        If Chk_SelectLedger2.CheckedItems.Count > 1 Then
        ElseIf Chk_SelectLedger2.CheckedItems.Count = 1 Then

        End If
    End Sub

    ''' <summary>
    ''' This works like the group select-all, but on Chk_SelectLedger2.
    ''' </summary>
    Private Sub Chk_SelectAll2_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll2.CheckedChanged
        If Chk_SelectAll2.Checked = True Then
            SelectAll(Chk_SelectLedger2)
            If Chk_SelectLedger2.CheckedItems.Count > 1 Then
            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
            End If
        Else
            UnSelectAll(Chk_SelectLedger2)
            If Chk_SelectLedger2.CheckedItems.Count > 1 Then

            ElseIf Chk_SelectLedger2.CheckedItems.Count = 1 Then

            ElseIf Chk_SelectLedger2.CheckedItems.Count = 0 Then

            End If
        End If
    End Sub

    ''' <summary>
    ''' This works like the group select-all, but on the containing-search results in
    ''' Chk_Containing2.
    ''' </summary>
    Private Sub Chk_Con_SelectAll2_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll2.CheckedChanged
        If Chk_Con_SelectAll2.Checked = True Then
            SelectAll(Chk_Containing2)
            If Chk_Containing2.CheckedItems.Count > 1 Then
            ElseIf Chk_Containing2.CheckedItems.Count = 1 Then
            End If
        Else
            UnSelectAll(Chk_Containing2)
            If Chk_Containing2.CheckedItems.Count > 1 Then

            ElseIf Chk_Containing2.CheckedItems.Count = 1 Then

            ElseIf Chk_Containing2.CheckedItems.Count = 0 Then

            End If
        End If
    End Sub

    Private Sub LoadVchType2()
        ' Screen updates and alerts are off while the scratch sheet is built and deleted; each
        ' exit path turns them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Ext_VchType2.Items.Clear()
        Try
            Dim wb As Excel.Workbook = Nothing
            Dim sheetName2 As String = ""
            Dim sheetName As String = Nothing
            Dim ObjConn As Object = Nothing
            Dim slistName As String = Nothing

            sheetName = "$MailingName as [Mailing Name]"

            slistName = "VoucherType"

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable

            Dim objRS As Object = Nothing
            Dim _iCount As Integer = 0

            ' ODBC data sources are tied to process bitness, so a 4-byte pointer (32-bit process)
            ' uses the 32-bit DSN and an 8-byte pointer uses the 64-bit one.
            If IntPtr.Size = 4 Then
                Try
                    ObjConn = CreateObject("ADODB.Connection")
                    ObjConn.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    EndProgressBar()

                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' This Return leaves the Sub from inside the Try, so ScreenUpdating and
                    ' DisplayAlerts are reset here before it.
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Return

                End Try

            ElseIf IntPtr.Size = 8 Then
                Try
                    ObjConn = CreateObject("ADODB.Connection")
                    ObjConn.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return

                End Try

            End If

            '*******TO Load Query

            For i As Integer = 1 To 1
                Try
                    objRS = CreateObject("ADODB.Recordset")
                    objRS.CursorLocation = 3

                    ' Only voucher types with at least one voucher are read, and the query returns
                    ' the single MailingName column.
                    objRS.Open("Select " & sheetName & " from  " & slistName & " where $_TotalVouchers > 0", ObjConn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    ' When the query fails, the open connection is closed before returning.
                    ObjConn.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' Sheets.Add makes the new sheet active, so the later ActiveSheet calls act on
                ' this scratch sheet.
                Dim tempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' If the rename fails, the sheet keeps its default name and the load carries
                    ' on.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LoadLedger"

                Catch ex As Exception
                End Try

                ' The QueryTable writes the recordset to the scratch sheet from A1, with field
                ' names in row 1 and one voucher type per row below.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                Try
                    qt.Refresh()
                Finally
                    ' The rows are already in the sheet after Refresh, so the recordset and the
                    ' connection are no longer needed.
                    objRS.Close()
                    ObjConn.Close()
                End Try

                ObjConn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' The header row is selected out to its last filled cell, so that "$" is
                    ' stripped from the column names.
                    Globals.ThisAddIn.Application.ActiveSheet.Range((Globals.ThisAddIn.Application.Selection), Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    sheetName = "$MailingName as [Mailing Name]"
                    ' A1 is overwritten anyway, so the header is "Mailing Name" whatever the
                    ' replace left there.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Mailing Name"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                    ' The selection runs from A2 down to the last filled cell, so only the names
                    ' are copied.
                    Globals.ThisAddIn.Application.ActiveSheet.Range((Globals.ThisAddIn.Application.Selection), Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim iClipData As String
                    iClipData = (Windows.Forms.Clipboard.GetText())
                    Try
                        ' Quotes are removed and the text is trimmed, which also drops the
                        ' trailing line break that the copied cells end with, so the split yields
                        ' no empty last item.
                        iClipData = iClipData.Replace("""", "").Trim
                    Catch ex As Exception

                    End Try
                    Dim slines = iClipData.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                    ' Distinct removes repeats while keeping first-seen order: copied rows
                    ' "Sales", "Purchase", "Sales" give the two items "Sales" and "Purchase".
                    Dim lines As String() = slines.Distinct().ToArray()

                    ' In Visual Basic an empty string compares equal to Nothing, so an empty
                    ' clipboard adds no items.
                    If iClipData = Nothing Then
                    Else
                        For Each line As String In lines
                            Chk_Ext_VchType2.Items.Add(line)

                        Next
                    End If
                    ' The scratch sheet is selected again and deleted while DisplayAlerts is still
                    ' off, so Excel asks for no confirmation.
                    tempSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try
            Next
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This runs after both the normal path and the outer Catch, so Excel's display settings
        ' are turned back on either way.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
