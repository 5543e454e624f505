' Lets the user pick which voucher types to include and how to filter ledgers on this form.
' Radio-button handlers show one filter panel and hide the others. When specific voucher types are
' chosen, LoadVchType pulls the voucher type names from an ODBC data source through ADODB. It
' writes them onto a temporary Excel sheet with a QueryTable and reads them back through the
' clipboard. It then fills the checklist with the distinct names and deletes that sheet.
Imports Microsoft.Office.Interop
Imports System
Imports System.Security


Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The voucher checklist and its select-all box are shown or hidden together, so choosing all
    ''' voucher types hides both.
    ''' </summary>
    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged
        If Rb_Ext_All.Checked = True Then
            Chk_Ext_VchType.Visible = False
            Chk_Vch_SelectAll.Visible = False
        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Vch_SelectAll.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' The list is rebuilt from the data source each time this button becomes checked, so earlier
    ''' ticks are lost on reselection.
    ''' </summary>
    Private Sub Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SpecificVch.CheckedChanged
        If Rb_SpecificVch.Checked = True Then
            Chk_Ext_VchType.Visible = True
            Chk_Vch_SelectAll.Visible = True
            LoadVchType()
        ElseIf Rb_SpecificVch.Checked = False Then
            Chk_Ext_VchType.Visible = False
            Chk_Vch_SelectAll.Visible = False
        End If
    End Sub
    Private Sub LoadVchType()
        ' Redraw and alerts are turned off so the sheet add and delete run without flicker or a
        ' delete prompt. Every exit path below turns both back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False : Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Ext_VchType.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked

        Try
            Dim srcdbfld As String = Nothing
            Dim srctbl As String = Nothing
            Dim src As String = Nothing
            srcdbfld = "$MailingName as [Mailing Name]"
            src = "VoucherType"
            Dim qt As Excel.QueryTable
            Dim conObj = Nothing
            Dim rsObj = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN is
                ' chosen to match that bitness. In any other case conObj stays Nothing and the
                ' recordset open below fails into its Catch.
                If (IntPtr.Size = 4) Then

                    conObj = CreateObject("ADODB.Connection")
                    conObj.Open("DSN=TallyODBC_9000;")

                ElseIf (IntPtr.Size = 8) Then
                    conObj = CreateObject("ADODB.Connection")
                    conObj.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception : GlobalVariable1.EndProgressBar() : MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True : Exit Sub


            End Try

            Dim intRecDisp = 1
            Try
                rsObj = CreateObject("ADODB.Recordset")
                ' 3 is ADO's client-side cursor. In the Open call, 1 and 3 are keyset cursor and
                ' optimistic locking. The filter keeps only voucher types that have at least one
                ' voucher.
                rsObj.CursorLocation = 3
                '10/09/2023
                rsObj.Open("Select " & srcdbfld & " from  " & src & " where $_TotalVouchers > 0", conObj, 1, 3)

            Catch ex As Exception : GlobalVariable1.EndProgressBar() : MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True : Exit Sub

            End Try

            Try
                ' Any error from this call is swallowed so loading still continues.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Renaming fails if a sheet with that name already exists; the error is ignored, and
            ' LoadSheet is found by the active sheet's index either way.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LoadLedger"

            Catch ex As Exception

            End Try
            Dim LoadSheet = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
            ' The QueryTable writes a header row of field names at A1, then one row per record.
            ' Refresh fills it, after which the connection is no longer needed.
            qt = LoadSheet.QueryTables.Add(Connection:=rsObj, Destination:=LoadSheet.Range("A1"))
            GlobalVariable1.cDs = New DataSet

            qt.Refresh()
            conObj.Close()
            conObj = Nothing
            ''30/10/2022
            '----------------------------
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The header row, up to its last filled cell, has "$" stripped, and then A1 is set
                ' to the display name.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                srcdbfld = "$MailingName as [Mailing Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Mailing Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' A2 down to the last contiguous filled cell is copied, so the clipboard text
                ' holds one value per line.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Dim retVal As String
                retVal = Clipboard.GetText()
                Try
                    ' Quotes are removed and Trim drops the trailing newline, so no empty last
                    ' item appears. For example, "Sales", "Purchase", "Sales" splits into three
                    ' items, and Distinct keeps "Sales" and "Purchase".
                    retVal = retVal.Replace("""", "").Trim
                Catch ex As Exception

                End Try
                Dim arr As String() = retVal.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                Dim arr1 As String() = arr.Distinct().ToArray()

                ' In VB a String equals Nothing when it is empty, so an empty copy adds no items.
                If retVal = Nothing Then
                Else
                    For Each s In arr1
                        Chk_Ext_VchType.Items.Add(s)
                    Next
                End If
                LoadSheet.Select()
                ' With alerts off, the temporary sheet is deleted without a confirmation prompt.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception : GlobalVariable1.EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            '----------------------------
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception : GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Each filter mode acts only when its button becomes checked; the other buttons' handlers hide
    ''' this panel. Lists are cleared before LoadGroup refills them.
    ''' </summary>
    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.CheckedChanged
        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            LoadGroup()
            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub
    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked = True Then
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            ' The placeholder is added before LoadValidLedger so it stays at index 0.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.CheckedChanged
        If Rb_Containing.Checked = True Then
            Grp_Containing.Visible = True
            ' The search text and its result list are reset before EmpRow runs.
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()
            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False
            EmpRow()

        End If


    End Sub


End Class
