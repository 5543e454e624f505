' Keeps the ledger-versus-voucher report options consistent and builds a per-particular summary of
' the active worksheet. The radio handler turns detail checkboxes on or off for whichever of the
' cash-and-bank, bank or cash panels is selected, and ticks the parent and primary-group options
' in ledger mode. The summary routine groups the active sheet's rows with a query string held in a
' shared field. It then exports the result through FrmResultsEarlyBinding and a FrmNavigate
' instance. Finally it adds Parent and PrimaryGroup columns looked up from the ledger sheet named
' by Trans_Deleted_ShtName1, with a progress window shown around the whole run.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whenever the Ledgers radio button changes either way. The outer branch picks ledger or
    ''' voucher mode and the inner branch picks the panel for the selected transaction type, so only
    ''' that panel's controls change.
    ''' </summary>
    Private Sub Rb_Ledgers_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Ledgers.CheckedChanged
        If Rb_Ledgers.Checked = True Then
            If Rb_CashBankTransactions.Checked = True Then
                Chk_ShowNarrations.Enabled = False
                Chk_PartyLedName.Enabled = False
                Chk_CashAndBank_TL.Enabled = False
                Chk_Columnar.Enabled = False
                Chk_TransType.Enabled = False
                Chk_Details_Summary.Enabled = False
                ' Opening and closing balances are forced on and their group is locked, so they
                ' cannot be turned off in ledger mode.
                Chk_BBOBCB.Checked = True
                Grp_OBCB.Enabled = False


                ' The disabled checkboxes are also cleared, so their values read false whatever
                ' the user had ticked before switching to ledgers.
                Chk_ShowNarrations.Checked = False
                Chk_PartyLedName.Checked = False
                Chk_CashAndBank_TL.Checked = False
                Chk_Columnar.Checked = False
                Chk_TransType.Checked = False
                Chk_Details_Summary.Checked = False
                Chk_Trans_Parent.Checked = True
                Chk_Trans_PriGrp.Checked = True
                Chk_CashBank_Summary.Checked = False
                Chk_CashBank_Summary.Enabled = False
            ElseIf Rb_BankTransactions.Checked = True Then
                Chk_Narration_BT.Enabled = False
                Chk_PartyName_BT.Enabled = False
                Chk_Parent_BT.Checked = True
                Chk_PrimaryGrp_BT.Checked = True
                Chk_TransType_BT.Enabled = False
                Chk_Columnar1.Enabled = False
                Chk_Bank_TL.Enabled = False
                ' Bank and cash panels also tick separate-worksheet output in ledger mode; the
                ' combined panel sets no such box here.
                Chk_SeperateWorkSheet.Checked = True
                Chk_OBCB_BT.Checked = True
                Grp_OBCB_BT.Enabled = False

                Chk_Narration_BT.Checked = False
                Chk_PartyName_BT.Checked = False
                Chk_TransType_BT.Checked = False
                Chk_Columnar1.Checked = False
                Chk_Bank_TL.Checked = False
                Chk_Bank_Summary.Checked = False
                Chk_Bank_Summary.Enabled = False
            ElseIf Rb_CashTransactions.Checked = True Then
                Chk_PartyName_CT.Enabled = False
                Chk_Narration_CT.Enabled = False
                Chk_Parent_CT.Checked = True
                Chk_PrimaryGrp_CT.Checked = True
                Chk_TransType_CT.Enabled = False
                Chk_Columnar2.Enabled = False
                Chk_Cash_TL.Enabled = False
                Chk_SeparateWorksheet.Checked = True
                Chk_CBOBCB.Checked = True
                Grp_OBCB_CT.Enabled = False


                Chk_PartyName_CT.Checked = False
                Chk_Narration_CT.Checked = False
                Chk_TransType_CT.Checked = False
                Chk_Columnar2.Checked = False
                Chk_Cash_TL.Checked = False
                Chk_Cash_Summary.Checked = False
                Chk_Cash_Summary.Enabled = False
            End If
        ElseIf Rb_Vouchers.Checked = True Then
            If Rb_CashBankTransactions.Checked = True Then
                Chk_ShowNarrations.Enabled = True
                Chk_PartyLedName.Enabled = True
                Chk_CashAndBank_TL.Enabled = True
                Chk_Columnar.Enabled = True
                Chk_TransType.Enabled = True
                Chk_Details_Summary.Enabled = True
                Chk_BBOBCB.Checked = False
                Grp_OBCB.Enabled = True
                Chk_Trans_Parent.Checked = False
                Chk_Trans_PriGrp.Checked = False
                Chk_CashBank_Summary.Enabled = True
            ElseIf Rb_BankTransactions.Checked = True Then
                Chk_Narration_BT.Enabled = True
                Chk_PartyName_BT.Enabled = True
                Chk_TransType_BT.Enabled = True
                Chk_Columnar1.Enabled = True
                Chk_Bank_TL.Enabled = True
                Chk_SeperateWorkSheet.Checked = False
                ' The ledger branch only disabled the enclosing group, so the balance checkbox
                ' itself is enabled here before being unticked.
                Chk_OBCB_BT.Enabled = True
                Grp_OBCB_BT.Enabled = True
                Chk_Parent_BT.Checked = False
                Chk_PrimaryGrp_BT.Checked = False
                Chk_Columnar1.Checked = False
                Chk_OBCB_BT.Checked = False
                Chk_Bank_Summary.Enabled = True
            ElseIf Rb_CashTransactions.Checked = True Then
                Chk_PartyName_CT.Enabled = True
                Chk_Narration_CT.Enabled = True
                Chk_TransType_CT.Enabled = True
                Chk_Columnar2.Enabled = True
                Chk_Cash_TL.Enabled = True
                Chk_SeparateWorksheet.Checked = False
                Chk_CBOBCB.Enabled = True
                Chk_Parent_CT.Checked = False
                Chk_PrimaryGrp_CT.Checked = False
                Chk_Columnar2.Checked = False
                Chk_CBOBCB.Checked = False
                Chk_Cash_Summary.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Summarises the active sheet by Particulars and appends each particular's parent and primary
    ''' group. The first Try runs the query and export, and on failure it closes the progress window
    ''' and exits. The second Try rewrites columns on whatever sheet is active afterwards.
    ''' </summary>
    Private Sub CashBank_TransactionSummary()
        WINCER_PF.processThread.Show("Extracting Summary Reports...Please wait...")

        Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            STartProgressBar()
            ' Captured before any export, so the query reads from the sheet the user was on.
            Dim ActiveShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' GFName gets one name per transaction type; if none of the three is checked it keeps
            ' its earlier value.
            If Rb_CashBankTransactions.Checked = True Then
                GFName = "CashBankTrans_Summary"
            ElseIf Rb_CashTransactions.Checked = True Then
                GFName = "CashTrans_Summary"
            ElseIf Rb_BankTransactions.Checked = True Then
                GFName = "BankTrans_Summary"
            End If

            ' The sheet name is used as a table in the form [Name$]. IsNull returns a boolean,
            ' never null, so the count is the number of rows in each group. For example, three
            ' Rent rows with debits 100, 200 and 0 give a count of 3 and a SumOfDebit of 300.
            Dim strSummaryView As String = "Select [Particulars] As [ClassifyOnParticulars],Count(IsNull([Particulars])) As CountOfParticulars, Sum([Debit]) As SumOfDebit, Sum([Credit]) As SumOfCredit From [" & ActiveShtName & "$] Group By [Particulars] Order By [Particulars] Asc"

            ' Stored in the shared field gREQryStr before the argument-less call below.
            gREQryStr = strSummaryView
            Dim strFile As String = "" : s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            With New FrmNavigate
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result skips the export, but the column work after this still runs
                    ' on the current active sheet.
                    If cDs.Tables(0).Rows.Count = 0 Then
                    Else
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        .LoadClassify()
                        .ExportToExcel()

                    End If

                End If
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter on the region around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
            MsgBox(ex.Message)
            WINCER_PF.processThread.Close()
            Exit Sub
        End Try
        ' Separate Try, reached only when the export above did not fail. It works on whichever
        ' sheet is active at this point.
        Try


            ' Taken before columns are inserted, since insertion leaves the row count unchanged.
            ' It bounds the fill range below.
            Dim rCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Inserting twice at column B pushes the original column B to D and leaves B and C
            ' empty for the lookups. Column A keeps the particulars that the lookups key on.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' Exact-match lookup (last argument 0) of column A in the first three columns of the
            ' ledger sheet, rows 2 to LedgersCnt. Column 2 of that range is the parent. RC[-1]
            ' from B means column A, and with LedgersCnt 50 the range is A2:C50.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Trans_Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' Same range, but the third column gives the primary group; RC[-2] from C also points
            ' to column A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Trans_Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            ' Fills both formulas down to the last used row; with rCount 10 they cover B2:C10.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & rCount))
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & rCount).Select()
            ' Copying and pasting values replaces the formulas with their results, so the columns
            ' no longer depend on the ledger sheet.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' Runs in its own Try, so a failed replace is ignored and does not skip the final
            ' selection.
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select()
                ' Clears cells whose whole content is #N/A, which is what an exact-match VLOOKUP
                ' gives for a particular missing from the ledger sheet.
                Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        ' Outside the second Try, whose exceptions are swallowed, so the progress window is
        ' closed after that block fails; the first block closes it itself.
        WINCER_PF.processThread.Close()

    End Sub
End Class
