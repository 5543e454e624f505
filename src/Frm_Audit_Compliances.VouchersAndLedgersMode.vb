' These procedures act on the active Excel worksheet through the add-in's application object and
' keep the audit form's check boxes in step with the chosen report mode. EmpCol removes columns
' whose only non-empty cell is a header naming a category, cost-centre or numbered debit/credit
' field, and Delete_EmptyColumns removes columns with a blank header.
' ReadLedgerNameFromActiveSheet saves the workbook, records its path in the form's field s, and
' fills Chk_ListOfLedgers with each distinct value of the sheet's Name column read back through
' the ACE OLE DB provider. The remaining handlers tick or clear the eighteen report check boxes
' together and relabel them as Vouchers, Ledgers or Breakup, following whichever mode radio button
' is checked.
Imports Microsoft.Office.Interop
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

#Region "Common_Procedures_which_are_used_for_Every_Combo_Box"

    ''' <summary>
    ''' Deletes a column only when CountA finds exactly one non-empty cell in it, which must be the
    ''' header, and that header matches one of the listed names; columns holding any data below the
    ''' header are kept.
    ''' </summary>
    Private Sub EmpCol()
        Try
            Dim EmpColNum As Int64
            ' The used-range column count is taken as the rightmost column index to scan.
            EmpColNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim i As Int64

            ' Scanning from right to left means deleting column i only shifts columns already
            ' visited, so the indices still to be checked keep pointing at the same columns.
            For i = EmpColNum To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    ' An empty header cell is skipped, so a column with one value below a blank
                    ' header is left alone.
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing AndAlso Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value Is DBNull.Value = False Then
                        Dim VN As String = Nothing
                        VN = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                        ' This is a substring test, so a header such as "SubCategory" is removed,
                        ' while the debit and credit tests below need an exact match: "Debit3" is
                        ' removed but "Debit6" or "Debit" is kept.
                        If VN.Contains("Category") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()

                        ElseIf VN.Contains("CostCentre") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()

                        ElseIf VN = "Debit1" Or VN = "Debit2" Or VN = "Debit3" Or VN = "Debit4" Or VN = "Debit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()

                        ElseIf VN = "Credit1" Or VN = "Credit2" Or VN = "Credit3" Or VN = "Credit4" Or VN = "Credit5" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes every column whose row-1 header is blank, whatever the rows below it hold, also
    ''' scanning right to left so that deletions do not shift unvisited columns.
    ''' </summary>
    Private Sub Delete_EmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim LCol As Integer
        LCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count
        For jj = LCol To 1 Step -1
            ' An empty header cell compares equal to the empty string here, so both truly empty
            ' cells and cells holding "" are treated as blank.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, jj).Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, jj).EntireColumn.Delete()
            Else

            End If
            ' Runs on every pass of the loop, leaving the selection at A1 once the scan ends.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next
    End Sub

    ''' <summary>
    ''' The ledger list is cleared before anything else, so if the query fails the list stays empty
    ''' instead of keeping names from an earlier sheet.
    ''' </summary>
    Private Sub ReadLedgerNameFromActiveSheet()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The provider reads the workbook file on disk, not the open window, so saving first makes
        ' unsaved edits to the sheet visible to the query.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Chk_ListOfLedgers.Items.Clear()
        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Dim Ocmd As OleDbCommand = Nothing, OApt As OleDbDataAdapter = Nothing
            Dim DtSt As New DataSet()
            Dim DT As New DataTable()
            ' HDR=YES makes the first row supply column names, so [Name] refers to the column
            ' whose header cell reads "Name".
            Using CmHoDBC As New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                CmHoDBC.Open()
                Dim orid As String = Nothing
                ' The worksheet is addressed as a table by appending "$" to its name, and grouping
                ' on Name returns one row per distinct value; for example rows named A, B, A give
                ' two list entries.
                orid = "Select [Name] From [" & SheetName & "$] Group By [Name]"
                Ocmd = New OleDbCommand(orid, CmHoDBC)
                OApt = New OleDbDataAdapter(Ocmd)
                Using OApt
                    OApt.Fill(DtSt)
                End Using
                ' The adapter fills a single result table, taken here as the first table of the
                ' data set.
                DT = DtSt.Tables(0)
                Ocmd.Cancel()
                CmHoDBC.Close()
            End Using
            ' Items are added in the order the provider returns the grouped rows, with no further
            ' sorting or filtering.
            For Each Dr1 As DataRow In DT.Rows
                Chk_ListOfLedgers.Items.Add(Dr1(0))
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Ticking the select-all box ticks all eighteen report boxes and clearing it clears them all,
    ''' overriding any individual choices made before.
    ''' </summary>
    Private Sub Chk_SelectAll4Vchrs_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll4Vchrs.CheckedChanged
        If Chk_SelectAll4Vchrs.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Checked = True
            Chk_GSTLiabilityDuringYearVch.Checked = True
            Chk_CustomerWithoutGSTNoVch.Checked = True
            Chk_SellerWithoutGSTNoVch.Checked = True
            Chk_ExpenseVchWithGSTVch.Checked = True
            Chk_ExpenseVchWithoutGSTVch.Checked = True
            Chk_IncomeVchwithGSTVch.Checked = True
            Chk_IncomeVchwithoutGSTVch.Checked = True
            Chk_ExpenseVchwithTDSVch.Checked = True
            Chk_ExpenseVchwithoutTDSVch.Checked = True
            Chk_CusSupWithDupGSTNoVch.Checked = True
            Chk_TDSLiabilityDuringYearVch.Checked = True
            Chk_PrepaidExpenses_BillWiseVch.Checked = True
            Chk_LS_NegativeLedgersVch.Checked = True
            Chk_NegativeStockVch.Checked = True
            Chk_NegativeBalanceInCashAcsVch.Checked = True
            Chk_ListOfRelationTypeTransactionsVch.Checked = True
            Chk_TransInSuspenseAcsVch.Checked = True
        ElseIf Chk_SelectAll4Vchrs.Checked = False Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Checked = False
            Chk_GSTLiabilityDuringYearVch.Checked = False
            Chk_CustomerWithoutGSTNoVch.Checked = False
            Chk_SellerWithoutGSTNoVch.Checked = False
            Chk_ExpenseVchWithGSTVch.Checked = False
            Chk_ExpenseVchWithoutGSTVch.Checked = False
            Chk_IncomeVchwithGSTVch.Checked = False
            Chk_IncomeVchwithoutGSTVch.Checked = False
            Chk_ExpenseVchwithTDSVch.Checked = False
            Chk_ExpenseVchwithoutTDSVch.Checked = False
            Chk_CusSupWithDupGSTNoVch.Checked = False
            Chk_TDSLiabilityDuringYearVch.Checked = False
            Chk_PrepaidExpenses_BillWiseVch.Checked = False
            Chk_LS_NegativeLedgersVch.Checked = False
            Chk_NegativeStockVch.Checked = False
            Chk_NegativeBalanceInCashAcsVch.Checked = False
            Chk_ListOfRelationTypeTransactionsVch.Checked = False
            Chk_TransInSuspenseAcsVch.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Fires both when this button becomes checked and when it becomes unchecked; each branch reads
    ''' the current state of the three mode buttons, so the labels follow whichever one is checked
    ''' at that moment.
    ''' </summary>
    Private Sub Rb_Vouchers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Vouchers.CheckedChanged
        If Rb_Vouchers.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Vouchers"
            Chk_GSTLiabilityDuringYearVch.Text = "Vouchers"
            Chk_CustomerWithoutGSTNoVch.Text = "Vouchers"
            Chk_SellerWithoutGSTNoVch.Text = "Vouchers"
            Chk_ExpenseVchWithGSTVch.Text = "Vouchers"
            Chk_ExpenseVchWithoutGSTVch.Text = "Vouchers"
            Chk_IncomeVchwithGSTVch.Text = "Vouchers"
            Chk_IncomeVchwithoutGSTVch.Text = "Vouchers"
            Chk_ExpenseVchwithTDSVch.Text = "Vouchers"
            Chk_ExpenseVchwithoutTDSVch.Text = "Vouchers"
            Chk_CusSupWithDupGSTNoVch.Text = "Vouchers"
            Chk_TDSLiabilityDuringYearVch.Text = "Vouchers"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Vouchers"
            Chk_LS_NegativeLedgersVch.Text = "Vouchers"
            Chk_NegativeStockVch.Text = "Vouchers"
            Chk_NegativeBalanceInCashAcsVch.Text = "Vouchers"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Vouchers"
            Chk_TransInSuspenseAcsVch.Text = "Vouchers"
            ' The select-all caption is renamed along with the eighteen report boxes so that it
            ' names the same mode.
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        ElseIf Rb_Ledgers.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Ledgers"
            Chk_GSTLiabilityDuringYearVch.Text = "Ledgers"
            Chk_CustomerWithoutGSTNoVch.Text = "Ledgers"
            Chk_SellerWithoutGSTNoVch.Text = "Ledgers"
            Chk_ExpenseVchWithGSTVch.Text = "Ledgers"
            Chk_ExpenseVchWithoutGSTVch.Text = "Ledgers"
            Chk_IncomeVchwithGSTVch.Text = "Ledgers"
            Chk_IncomeVchwithoutGSTVch.Text = "Ledgers"
            Chk_ExpenseVchwithTDSVch.Text = "Ledgers"
            Chk_ExpenseVchwithoutTDSVch.Text = "Ledgers"
            Chk_CusSupWithDupGSTNoVch.Text = "Ledgers"
            Chk_TDSLiabilityDuringYearVch.Text = "Ledgers"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Ledgers"
            Chk_LS_NegativeLedgersVch.Text = "Ledgers"
            Chk_NegativeStockVch.Text = "Ledgers"
            Chk_NegativeBalanceInCashAcsVch.Text = "Ledgers"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Ledgers"
            Chk_TransInSuspenseAcsVch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_DailyBreakup.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Breakup"
            Chk_GSTLiabilityDuringYearVch.Text = "Breakup"
            Chk_CustomerWithoutGSTNoVch.Text = "Breakup"
            Chk_SellerWithoutGSTNoVch.Text = "Breakup"
            Chk_ExpenseVchWithGSTVch.Text = "Breakup"
            Chk_ExpenseVchWithoutGSTVch.Text = "Breakup"
            Chk_IncomeVchwithGSTVch.Text = "Breakup"
            Chk_IncomeVchwithoutGSTVch.Text = "Breakup"
            Chk_ExpenseVchwithTDSVch.Text = "Breakup"
            Chk_ExpenseVchwithoutTDSVch.Text = "Breakup"
            Chk_CusSupWithDupGSTNoVch.Text = "Breakup"
            Chk_TDSLiabilityDuringYearVch.Text = "Breakup"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Breakup"
            Chk_LS_NegativeLedgersVch.Text = "Breakup"
            Chk_NegativeStockVch.Text = "Breakup"
            Chk_NegativeBalanceInCashAcsVch.Text = "Breakup"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Breakup"
            Chk_TransInSuspenseAcsVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the Vouchers handler with the first two branches swapped, so a switch between these
    ''' two buttons runs both handlers and each sets the same labels, whichever event fires first.
    ''' </summary>
    Private Sub Rb_Ledgers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledgers.CheckedChanged
        If Rb_Ledgers.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Ledgers"
            Chk_GSTLiabilityDuringYearVch.Text = "Ledgers"
            Chk_CustomerWithoutGSTNoVch.Text = "Ledgers"
            Chk_SellerWithoutGSTNoVch.Text = "Ledgers"
            Chk_ExpenseVchWithGSTVch.Text = "Ledgers"
            Chk_ExpenseVchWithoutGSTVch.Text = "Ledgers"
            Chk_IncomeVchwithGSTVch.Text = "Ledgers"
            Chk_IncomeVchwithoutGSTVch.Text = "Ledgers"
            Chk_ExpenseVchwithTDSVch.Text = "Ledgers"
            Chk_ExpenseVchwithoutTDSVch.Text = "Ledgers"
            Chk_CusSupWithDupGSTNoVch.Text = "Ledgers"
            Chk_TDSLiabilityDuringYearVch.Text = "Ledgers"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Ledgers"
            Chk_LS_NegativeLedgersVch.Text = "Ledgers"
            Chk_NegativeStockVch.Text = "Ledgers"
            Chk_NegativeBalanceInCashAcsVch.Text = "Ledgers"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Ledgers"
            Chk_TransInSuspenseAcsVch.Text = "Ledgers"
            Chk_SelectAll4Vchrs.Text = "Select All for Ledgers"
        ElseIf Rb_Vouchers.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Vouchers"
            Chk_GSTLiabilityDuringYearVch.Text = "Vouchers"
            Chk_CustomerWithoutGSTNoVch.Text = "Vouchers"
            Chk_SellerWithoutGSTNoVch.Text = "Vouchers"
            Chk_ExpenseVchWithGSTVch.Text = "Vouchers"
            Chk_ExpenseVchWithoutGSTVch.Text = "Vouchers"
            Chk_IncomeVchwithGSTVch.Text = "Vouchers"
            Chk_IncomeVchwithoutGSTVch.Text = "Vouchers"
            Chk_ExpenseVchwithTDSVch.Text = "Vouchers"
            Chk_ExpenseVchwithoutTDSVch.Text = "Vouchers"
            Chk_CusSupWithDupGSTNoVch.Text = "Vouchers"
            Chk_TDSLiabilityDuringYearVch.Text = "Vouchers"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Vouchers"
            Chk_LS_NegativeLedgersVch.Text = "Vouchers"
            Chk_NegativeStockVch.Text = "Vouchers"
            Chk_NegativeBalanceInCashAcsVch.Text = "Vouchers"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Vouchers"
            Chk_TransInSuspenseAcsVch.Text = "Vouchers"
            Chk_SelectAll4Vchrs.Text = "Select All for Vouchers"
        ElseIf Rb_DailyBreakup.Checked = True Then
            Chk_TransInDutiesTaxesAcsDuringYearVch.Text = "Breakup"
            Chk_GSTLiabilityDuringYearVch.Text = "Breakup"
            Chk_CustomerWithoutGSTNoVch.Text = "Breakup"
            Chk_SellerWithoutGSTNoVch.Text = "Breakup"
            Chk_ExpenseVchWithGSTVch.Text = "Breakup"
            Chk_ExpenseVchWithoutGSTVch.Text = "Breakup"
            Chk_IncomeVchwithGSTVch.Text = "Breakup"
            Chk_IncomeVchwithoutGSTVch.Text = "Breakup"
            Chk_ExpenseVchwithTDSVch.Text = "Breakup"
            Chk_ExpenseVchwithoutTDSVch.Text = "Breakup"
            Chk_CusSupWithDupGSTNoVch.Text = "Breakup"
            Chk_TDSLiabilityDuringYearVch.Text = "Breakup"
            Chk_PrepaidExpenses_BillWiseVch.Text = "Breakup"
            Chk_LS_NegativeLedgersVch.Text = "Breakup"
            Chk_NegativeStockVch.Text = "Breakup"
            Chk_NegativeBalanceInCashAcsVch.Text = "Breakup"
            Chk_ListOfRelationTypeTransactionsVch.Text = "Breakup"
            Chk_TransInSuspenseAcsVch.Text = "Breakup"
            Chk_SelectAll4Vchrs.Text = "Select All for Breakup"
        End If
    End Sub

#End Region

End Class
