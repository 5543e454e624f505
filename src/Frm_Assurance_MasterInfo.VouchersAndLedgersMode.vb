' Prepares the active Excel sheet of the add-in for ledger and voucher work, and keeps the form's
' option checkboxes consistent. EmpCol and Delete_EmptyColumns delete columns from the sheet,
' walking from the right-most used column leftward. ReadLedgerNameFromActiveSheet saves the
' workbook, queries the saved file through the ACE OLE DB provider and fills Chk_ListOfLedgers
' with the distinct values of its Name column. The remaining handlers make the select-all box
' drive twenty group checkboxes, and make the radio buttons relabel those boxes as Vouchers,
' Ledgers or Breakup.
Imports System.Data.OleDb

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes columns whose only filled cell is a header matching one of the listed patterns. Any
    ''' exception is shown in a message box and ends the loop, so columns to its left stay
    ''' unchecked.
    ''' </summary>
    Private Sub EmpCol()
        Try
            Dim l_cnt As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' Runs right to left because deleting column i shifts only columns already visited, so
            ' no column is skipped.
            For i As Long = l_cnt To 1 Step -1
                ' CountA counts non-empty cells in the whole column. A count of 1 together with a
                ' non-empty header means the header is the only value. For example, "Debit1" with
                ' no amounts gives 1 and is deleted, while "Debit1" with one amount gives 2 and is
                ' kept.
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1) Then
                    If Not (Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value Is Nothing) Then
                        Dim colref As String = Nothing
                        colref = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                        ' Contains is a case-sensitive substring test, so "CategoryName" matches
                        ' but "category" does not.
                        If colref.Contains("Category") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                        ElseIf colref.Contains("CostCentre") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                        ElseIf colref = "Debit1" Or colref = "Debit2" Or colref = "Debit3" Or colref = "Debit4" Or colref = "Debit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                        ElseIf colref = "Credit1" Or colref = "Credit2" Or colref = "Credit3" Or colref = "Credit4" Or colref = "Credit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every column whose row-1 cell is blank, whatever data sits below it. DisplayAlerts
    ''' and ScreenUpdating are switched off and are still off when this returns.
    ''' </summary>
    Private Sub Delete_EmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim xls As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count
        ' Goes right to left for the same reason as EmpCol, so a deletion never shifts an
        ' unvisited column into an index already passed.
        For i As Integer = xls To 1 Step -1
            ' An empty cell's Value is Nothing, and Nothing compared with "" is True in Visual
            ' Basic, so truly blank headers match as well as empty strings.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).EntireColumn.Delete()
            End If
            ' Runs on every pass, resetting the selection to A1 after each column check.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next
    End Sub

    ''' <summary>
    ''' Lists the distinct entries of the active sheet's Name column as checklist items. The query
    ''' reads the workbook file rather than the live sheet, which is why the workbook is saved
    ''' first.
    ''' </summary>
    Private Sub ReadLedgerNameFromActiveSheet()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The OLE DB provider reads the file on disk, so unsaved edits would not be seen without
        ' this save. DisplayAlerts is turned off first so that no prompt blocks the save.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        ' Cleared before the Try, so any failure below leaves the list empty instead of showing
        ' stale names.
        Chk_ListOfLedgers.Items.Clear()
        ' The full path of the just-saved workbook, used as the connection's Data Source.
        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Dim Rdr As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Dim cmd As OleDbCommand = Nothing
            Dim obj_oleadap As OleDbDataAdapter = Nothing
            Dim ds_getsheet As New DataSet
            Dim dt_Ledger As New DataTable
            ' HDR=YES makes the provider treat row 1 as column names, so [Name] refers to the
            ' column headed "Name". A sheet without that header makes the query fail.
            Using OleCon As New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            OleCon.Open()
            ' The sheet is addressed as [SheetName$]. Group By collapses repeated names into one
            ' row each, so a name appearing on ten rows is listed once.
            Dim Sql As String = "Select [Name] From [" & Rdr + "$] Group By [Name]"
            cmd = New OleDbCommand(Sql, OleCon)
            obj_oleadap = New OleDbDataAdapter(cmd)
            obj_oleadap.Fill(ds_getsheet)
            ' The first and only table filled by the single SELECT, copied out so it stays usable
            ' after the connection closes.
            dt_Ledger = ds_getsheet.Tables(0)
            cmd.Cancel()
            OleCon.Close()
            End Using
            ' Adds the first column of each row, the grouped Name value, in the order the provider
            ' returned them.
            For Each dr As DataRow In dt_Ledger.Rows
                Chk_ListOfLedgers.Items.Add(dr(0))
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the select-all state onto all twenty group checkboxes, covering both assets with
    ''' credit balances and liabilities with debit balances. The ElseIf covers every unchecked case,
    ''' so each change of the master box overwrites any individual choices.
    ''' </summary>
    Private Sub Chk_SelectAll4Vchrs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll4Vchrs.CheckedChanged
        If Chk_SelectAll4Vchrs.Checked = True Then
            Chk_FixedAssets_CrBal.Checked = True
            Chk_Investment_CrBal.Checked = True
            Chk_CurrentAssets_CrBal.Checked = True
            Chk_LoadAdvAssets_CrBal.Checked = True
            Chk_SundryDeb_CrBal.Checked = True
            Chk_BankAccount_CrBal.Checked = True
            Chk_CapitalAccount_DrBal.Checked = True
            Chk_LoadLiab_DrBal.Checked = True
            Chk_SecuredLoans_DrBal.Checked = True
            Chk_UnsecuredLoan_DrBal.Checked = True
            Chk_CurrLiab_DrBal.Checked = True
            Chk_DutiesTaxesDrBalVch.Checked = True
            Chk_ProvisionsWithDrBalVch.Checked = True
            Chk_SundryCreditor_DrBal.Checked = True
            Chk_DirInDirIncome_DrBal.Checked = True
            Chk_DirInDirExp_CrBal.Checked = True
            Chk_PrepaidExpensesWithCrBalVch.Checked = True
            Chk_StockOCBWithCrZeroBalVch.Checked = True
            Chk_PrepaidExp_OBVch.Checked = True
            Chk_RevenueLedgersOB.Checked = True
        ElseIf Chk_SelectAll4Vchrs.Checked = False Then
            Chk_FixedAssets_CrBal.Checked = False
            Chk_Investment_CrBal.Checked = False
            Chk_CurrentAssets_CrBal.Checked = False
            Chk_LoadAdvAssets_CrBal.Checked = False
            Chk_SundryDeb_CrBal.Checked = False
            Chk_BankAccount_CrBal.Checked = False
            Chk_CapitalAccount_DrBal.Checked = False
            Chk_LoadLiab_DrBal.Checked = False
            Chk_SecuredLoans_DrBal.Checked = False
            Chk_UnsecuredLoan_DrBal.Checked = False
            Chk_CurrLiab_DrBal.Checked = False
            Chk_DutiesTaxesDrBalVch.Checked = False
            Chk_ProvisionsWithDrBalVch.Checked = False
            Chk_SundryCreditor_DrBal.Checked = False
            Chk_DirInDirIncome_DrBal.Checked = False
            Chk_DirInDirExp_CrBal.Checked = False
            Chk_PrepaidExpensesWithCrBalVch.Checked = False
            Chk_StockOCBWithCrZeroBalVch.Checked = False
            Chk_PrepaidExp_OBVch.Checked = False
            Chk_RevenueLedgersOB.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Relabels the twenty group checkboxes and the select-all box after whichever radio button is
    ''' now checked. The event also fires when Rb_Vouchers loses its check, and then one of the
    ''' other branches supplies the new labels.
    ''' </summary>
    Private Sub Rb_Vouchers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Vouchers.CheckedChanged
        If Rb_Vouchers.Checked = True Then
            Chk_FixedAssets_CrBal.Text = "Vouchers"
            Chk_Investment_CrBal.Text = "Vouchers"
            Chk_CurrentAssets_CrBal.Text = "Vouchers"
            Chk_LoadAdvAssets_CrBal.Text = "Vouchers"
            Chk_SundryDeb_CrBal.Text = "Vouchers"
            Chk_BankAccount_CrBal.Text = "Vouchers"
            Chk_CapitalAccount_DrBal.Text = "Vouchers"
            Chk_LoadLiab_DrBal.Text = "Vouchers"
            Chk_SecuredLoans_DrBal.Text = "Vouchers"
            Chk_UnsecuredLoan_DrBal.Text = "Vouchers"
            Chk_CurrLiab_DrBal.Text = "Vouchers"
            Chk_DutiesTaxesDrBalVch.Text = "Vouchers"
            Chk_ProvisionsWithDrBalVch.Text = "Vouchers"
            Chk_SundryCreditor_DrBal.Text = "Vouchers"
            Chk_DirInDirIncome_DrBal.Text = "Vouchers"
            Chk_DirInDirExp_CrBal.Text = "Vouchers"
            Chk_PrepaidExpensesWithCrBalVch.Text = "Vouchers"
            Chk_StockOCBWithCrZeroBalVch.Text = "Vouchers"
            Chk_PrepaidExp_OBVch.Text = "Vouchers"
            Chk_RevenueLedgersOB.Text = "Vouchers"
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        ElseIf Rb_Ledgers.Checked = True Then
            Chk_FixedAssets_CrBal.Text = "Ledgers"
            Chk_Investment_CrBal.Text = "Ledgers"
            Chk_CurrentAssets_CrBal.Text = "Ledgers"
            Chk_LoadAdvAssets_CrBal.Text = "Ledgers"
            Chk_SundryDeb_CrBal.Text = "Ledgers"
            Chk_BankAccount_CrBal.Text = "Ledgers"
            Chk_CapitalAccount_DrBal.Text = "Ledgers"
            Chk_LoadLiab_DrBal.Text = "Ledgers"
            Chk_SecuredLoans_DrBal.Text = "Ledgers"
            Chk_UnsecuredLoan_DrBal.Text = "Ledgers"
            Chk_CurrLiab_DrBal.Text = "Ledgers"
            Chk_DutiesTaxesDrBalVch.Text = "Ledgers"
            Chk_ProvisionsWithDrBalVch.Text = "Ledgers"
            Chk_SundryCreditor_DrBal.Text = "Ledgers"
            Chk_DirInDirIncome_DrBal.Text = "Ledgers"
            Chk_DirInDirExp_CrBal.Text = "Ledgers"
            Chk_PrepaidExpensesWithCrBalVch.Text = "Ledgers"
            Chk_StockOCBWithCrZeroBalVch.Text = "Ledgers"
            Chk_PrepaidExp_OBVch.Text = "Ledgers"
            Chk_RevenueLedgersOB.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_DailyBreakup.Checked = True Then
            Chk_FixedAssets_CrBal.Text = "Breakup"
            Chk_Investment_CrBal.Text = "Breakup"
            Chk_CurrentAssets_CrBal.Text = "Breakup"
            Chk_LoadAdvAssets_CrBal.Text = "Breakup"
            Chk_SundryDeb_CrBal.Text = "Breakup"
            Chk_BankAccount_CrBal.Text = "Breakup"
            Chk_CapitalAccount_DrBal.Text = "Breakup"
            Chk_LoadLiab_DrBal.Text = "Breakup"
            Chk_SecuredLoans_DrBal.Text = "Breakup"
            Chk_UnsecuredLoan_DrBal.Text = "Breakup"
            Chk_CurrLiab_DrBal.Text = "Breakup"
            Chk_DutiesTaxesDrBalVch.Text = "Breakup"
            Chk_ProvisionsWithDrBalVch.Text = "Breakup"
            Chk_SundryCreditor_DrBal.Text = "Breakup"
            Chk_DirInDirIncome_DrBal.Text = "Breakup"
            Chk_DirInDirExp_CrBal.Text = "Breakup"
            Chk_PrepaidExpensesWithCrBalVch.Text = "Breakup"
            Chk_StockOCBWithCrZeroBalVch.Text = "Breakup"
            Chk_PrepaidExp_OBVch.Text = "Breakup"
            Chk_RevenueLedgersOB.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        End If
    End Sub
    ''' <summary>
    ''' Mirrors Rb_Vouchers_CheckedChanged with its branches reordered. When the choice moves
    ''' between two radio buttons, both handlers run and write the same labels, so the final text
    ''' does not depend on which event fires first.
    ''' </summary>
    Private Sub Rb_Ledgers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledgers.CheckedChanged
        If Rb_Ledgers.Checked = True Then
            Chk_FixedAssets_CrBal.Text = "Ledgers"
            Chk_Investment_CrBal.Text = "Ledgers"
            Chk_CurrentAssets_CrBal.Text = "Ledgers"
            Chk_LoadAdvAssets_CrBal.Text = "Ledgers"
            Chk_SundryDeb_CrBal.Text = "Ledgers"
            Chk_BankAccount_CrBal.Text = "Ledgers"
            Chk_CapitalAccount_DrBal.Text = "Ledgers"
            Chk_LoadLiab_DrBal.Text = "Ledgers"
            Chk_SecuredLoans_DrBal.Text = "Ledgers"
            Chk_UnsecuredLoan_DrBal.Text = "Ledgers"
            Chk_CurrLiab_DrBal.Text = "Ledgers"
            Chk_DutiesTaxesDrBalVch.Text = "Ledgers"
            Chk_ProvisionsWithDrBalVch.Text = "Ledgers"
            Chk_SundryCreditor_DrBal.Text = "Ledgers"
            Chk_DirInDirIncome_DrBal.Text = "Ledgers"
            Chk_DirInDirExp_CrBal.Text = "Ledgers"
            Chk_PrepaidExpensesWithCrBalVch.Text = "Ledgers"
            Chk_StockOCBWithCrZeroBalVch.Text = "Ledgers"
            Chk_PrepaidExp_OBVch.Text = "Ledgers"
            Chk_RevenueLedgersOB.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_Vouchers.Checked = True Then
            Chk_FixedAssets_CrBal.Text = "Vouchers"
            Chk_Investment_CrBal.Text = "Vouchers"
            Chk_CurrentAssets_CrBal.Text = "Vouchers"
            Chk_LoadAdvAssets_CrBal.Text = "Vouchers"
            Chk_SundryDeb_CrBal.Text = "Vouchers"
            Chk_BankAccount_CrBal.Text = "Vouchers"
            Chk_CapitalAccount_DrBal.Text = "Vouchers"
            Chk_LoadLiab_DrBal.Text = "Vouchers"
            Chk_SecuredLoans_DrBal.Text = "Vouchers"
            Chk_UnsecuredLoan_DrBal.Text = "Vouchers"
            Chk_CurrLiab_DrBal.Text = "Vouchers"
            Chk_DutiesTaxesDrBalVch.Text = "Vouchers"
            Chk_ProvisionsWithDrBalVch.Text = "Vouchers"
            Chk_SundryCreditor_DrBal.Text = "Vouchers"
            Chk_DirInDirIncome_DrBal.Text = "Vouchers"
            Chk_DirInDirExp_CrBal.Text = "Vouchers"
            Chk_PrepaidExpensesWithCrBalVch.Text = "Vouchers"
            Chk_StockOCBWithCrZeroBalVch.Text = "Vouchers"
            Chk_PrepaidExp_OBVch.Text = "Vouchers"
            Chk_RevenueLedgersOB.Text = "Vouchers"
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        ElseIf Rb_DailyBreakup.Checked = True Then
            Chk_FixedAssets_CrBal.Text = "Breakup"
            Chk_Investment_CrBal.Text = "Breakup"
            Chk_CurrentAssets_CrBal.Text = "Breakup"
            Chk_LoadAdvAssets_CrBal.Text = "Breakup"
            Chk_SundryDeb_CrBal.Text = "Breakup"
            Chk_BankAccount_CrBal.Text = "Breakup"
            Chk_CapitalAccount_DrBal.Text = "Breakup"
            Chk_LoadLiab_DrBal.Text = "Breakup"
            Chk_SecuredLoans_DrBal.Text = "Breakup"
            Chk_UnsecuredLoan_DrBal.Text = "Breakup"
            Chk_CurrLiab_DrBal.Text = "Breakup"
            Chk_DutiesTaxesDrBalVch.Text = "Breakup"
            Chk_ProvisionsWithDrBalVch.Text = "Breakup"
            Chk_SundryCreditor_DrBal.Text = "Breakup"
            Chk_DirInDirIncome_DrBal.Text = "Breakup"
            Chk_DirInDirExp_CrBal.Text = "Breakup"
            Chk_PrepaidExpensesWithCrBalVch.Text = "Breakup"
            Chk_StockOCBWithCrZeroBalVch.Text = "Breakup"
            Chk_PrepaidExp_OBVch.Text = "Breakup"
            Chk_RevenueLedgersOB.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        End If
    End Sub

End Class
