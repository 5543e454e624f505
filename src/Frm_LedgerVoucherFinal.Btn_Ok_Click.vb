' Runs the report chosen on the form's active tab when OK is clicked, reshapes the resulting
' worksheet in Excel, and saves the workbook. The handler turns off alerts and screen updating and
' copies checkbox states into shared flags such as ShowNarr and ShowBillWise. It may call
' AddingListOfLedgers, then hands off to InputTab_Code, ExtractTab_Code or MonthlyTab_Code. After
' extraction it moves columns, splits signed balances into Dr/Cr and builds or deletes a running
' CumTotal column. The sheet named by Deleted_ShtName is deleted at several points, and errors
' that escape are shown in a message box instead of saving.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports T_CAAT.GlobalVariable1
Imports Microsoft.Win32
Imports System.IO.Directory
Imports WINCER_Tab.CustomTabControl
Imports System.Data.OleDb
Imports WINCER_GRD.WINCERGrid
Imports Newtonsoft.Json
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click

        ' Alerts and screen updating stay off while the sheet is rebuilt, so Excel shows no
        ' prompts and does not redraw on every step. They are turned back on at the end of the
        ' Input and Extract branches, in the Extract early exit, and after Close at the bottom.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim vchname As String
        vchname = Nothing
        ' RequestXML is cleared so nothing left from an earlier click is carried into the tab code
        ' called below.
        GlobalVariable1.RequestXML = Nothing

        ' The Extract branch ends the progress bar at its early exit and again at SkipDailyFormat.
        STartProgressBar()
        Try
            ' Dispatch is by the Name of the selected tab page: "Input", "Extract" or "Monthwise".
            ' A tab with any other name runs no report code but still reaches the save below.
            If TabControl1.SelectedTab.Name = "Input" Then

                ' The checkbox states become the strings "Yes" or "No" in the shared ShowNarr and
                ' ShowBillWise flags. They are set before InputTab_Code is called, so they are in
                ' place when it runs.
                If Chk_Narration1.Checked = True Then
                    ShowNarr = "Yes"
                Else
                    ShowNarr = "No"
                End If
                If Chk_BillWise.Checked = True Then
                    ShowBillWise = "Yes"
                Else
                    ShowBillWise = "No"
                End If

                If Chk_LNParent.Checked = True Or Chk_LNPrimaryGroup.Checked = True Or Chk_CLNParent.Checked = True Or Chk_CLNPrimaryGroup.Checked = True Then
                    AddingListOfLedgers()
                End If
                InputTab_Code()

                ' Any error from Delete_BillWiseDetailsColumns is swallowed, so the scratch-sheet
                ' removal and the save still run.
                Try
                    Delete_BillWiseDetailsColumns()
                Catch ex4 As Exception
                End Try

                Try
                    ' With alerts off, Excel deletes the sheet without asking for confirmation.
                    ' The empty Catch covers the case where no sheet named Deleted_ShtName exists.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Delete()
                Catch ex4 As Exception

                End Try

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            ElseIf TabControl1.SelectedTab.Name = "Extract" Then

                Try
                    ' Early-exit path: when either register flag is "True", this click only
                    ' records the choices and closes the form. It skips extraction, the save and
                    ' the scratch-sheet cleanup. If anything inside throws, the Catch swallows it
                    ' and the normal Extract path below runs instead.
                    If TCAAT_AuditSummariesSalesReg_Ledgers = "True" Or TCAAT_AuditSummariesPurcReg_Ledgers = "True" Then
                        If TCAAT_AuditSummariesSalesReg_Ledgers = "True" Then
                            ' The SepWS status mirrors Chk_Ledgerwise as the string "True" or
                            ' "False".
                            If Chk_Ledgerwise.Checked = True Then
                                TCAAT_AuditSummaries_SalesRegLedgers_SepWS_Status = "True"
                            ElseIf Chk_Ledgerwise.Checked = False Then
                                TCAAT_AuditSummaries_SalesRegLedgers_SepWS_Status = "False"
                            End If
                            ' The list is cleared first, so items from an earlier click do not
                            ' pile up. It is then filled with the text of the checked items from
                            ' whichever list matches the selected radio button. With no radio
                            ' button selected, the list stays empty.
                            TCAAT_AuditSummaries_Ary_SalesRegLedgers_SelLedgers.Clear()
                            If Rb_Group.Checked = True Then
                                For i As Integer = 0 To Chk_Grpledger.CheckedItems.Count - 1
                                    TCAAT_AuditSummaries_Ary_SalesRegLedgers_SelLedgers.Add(Chk_Grpledger.CheckedItems.Item(i).ToString)
                                Next
                            ElseIf Rb_Ledger.Checked = True Then
                                For i As Integer = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                                    TCAAT_AuditSummaries_Ary_SalesRegLedgers_SelLedgers.Add(Chk_SelectLedger.CheckedItems.Item(i).ToString)
                                Next
                            ElseIf Rb_Containing.Checked = True Then
                                For i As Integer = 0 To Chk_Containing.CheckedItems.Count - 1
                                    TCAAT_AuditSummaries_Ary_SalesRegLedgers_SelLedgers.Add(Chk_Containing.CheckedItems.Item(i).ToString)
                                Next
                            End If
                        End If
                        ' These are the same steps as for the sales list and read the same
                        ' controls. When both flags are "True", both lists end up with identical
                        ' entries.
                        If TCAAT_AuditSummariesPurcReg_Ledgers = "True" Then
                            If Chk_Ledgerwise.Checked = True Then
                                TCAAT_AuditSummaries_PurcRegLedgers_SepWS_Status = "True"
                            ElseIf Chk_Ledgerwise.Checked = False Then
                                TCAAT_AuditSummaries_PurcRegLedgers_SepWS_Status = "False"
                            End If
                            TCAAT_AuditSummaries_Ary_PurcRegLedgers_SelLedgers.Clear()
                            If Rb_Group.Checked = True Then
                                For i As Integer = 0 To Chk_Grpledger.CheckedItems.Count - 1
                                    TCAAT_AuditSummaries_Ary_PurcRegLedgers_SelLedgers.Add(Chk_Grpledger.CheckedItems.Item(i).ToString)
                                Next
                            ElseIf Rb_Ledger.Checked = True Then
                                For i As Integer = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                                    TCAAT_AuditSummaries_Ary_PurcRegLedgers_SelLedgers.Add(Chk_SelectLedger.CheckedItems.Item(i).ToString)
                                Next
                            ElseIf Rb_Containing.Checked = True Then
                                For i As Integer = 0 To Chk_Containing.CheckedItems.Count - 1
                                    TCAAT_AuditSummaries_Ary_PurcRegLedgers_SelLedgers.Add(Chk_Containing.CheckedItems.Item(i).ToString)
                                Next
                            End If
                        End If
                        EndProgressBar()
                        Close()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End If
                Catch ex1 As Exception
                End Try


                If Chk_DisplayNarration.Checked = True Then
                    ShowNarr = "Yes"
                ElseIf Chk_DisplayNarration.Checked = False Then
                    ShowNarr = "No"
                End If
                ' Chk_Ext_BillWise sets ShowBillWise and ShowExplodeFlag together: both become
                ' "Yes" when it is ticked and both become "No" when it is clear.
                If Chk_Ext_BillWise.Checked = True Then
                    ShowBillWise = "Yes"
                    ShowExplodeFlag = "Yes"
                Else
                    ShowBillWise = "No"
                    ShowExplodeFlag = "No"
                End If

                If Chk_LNParent_Ext.Checked = True Or Chk_LNPrimaryGrp_Ext.Checked = True Or Chk_CLN_Parent_Ext.Checked = True Or Chk_CLN_PrimaryGrp_Ext.Checked = True Then
                    AddingListOfLedgers()
                End If
                ExtractTab_Code()
                ' Both settings are switched off again after ExtractTab_Code returns, whatever
                ' state it left them in, before the sheet is reshaped.
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' With Chk_Trendlines ticked, no filter is added; that path deletes the
                    ' CumTotal column further down instead. Errors from Add_Filter are ignored.
                    If Chk_Trendlines.Checked = True Then
                    Else
                        Add_Filter()
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' When both the daily break-up and ledger-wise options are ticked, the GoTo
                    ' jumps to SkipDailyFormat. This skips the column move, the Dr/Cr split and
                    ' the final re-fit. An error from Daily_BreakUps is rethrown to the outer
                    ' Catch, which shows the message and skips the save.
                    If Chk_DlyBrkUp.Checked = True Then
                        If Chk_Ledgerwise.Checked = True Then
                            GoTo SkipDailyFormat
                        Else
                            Daily_BreakUps()
                        End If

                    End If
                Catch ex As Exception
                    Throw
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()


                Dim DoubleEntry_FirstColmun As String
                Try
                    ' This runs only when none of the four parent or primary-group options is
                    ' ticked. The column whose row-1 header is exactly "CorrLedgerName" (whole
                    ' cell, any case) is cut and inserted at C. For example, a header in F moves
                    ' to C, and the former C:E become D:F.
                    If Chk_LNParent_Ext.Checked = False And Chk_LNPrimaryGrp_Ext.Checked = False And Chk_CLN_Parent_Ext.Checked = False And Chk_CLN_PrimaryGrp_Ext.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLedgerName", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                                           , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        ' The found cell's address is passed through REMOVEALPHA, and the result
                        ' is used as both ends of a whole-column range.
                        DoubleEntry_FirstColmun = Globals.ThisAddIn.Application.Selection.Address
                        DoubleEntry_FirstColmun = REMOVEALPHA(DoubleEntry_FirstColmun)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(DoubleEntry_FirstColmun & ":" & DoubleEntry_FirstColmun & "").Select()
                        Globals.ThisAddIn.Application.Selection.Cut()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    End If
                Catch ex As Exception
                    ' If the header is missing, Find returns Nothing and the Select throws.
                    ' Clearing CutCopyMode drops any pending cut, so the sheet is not left waiting
                    ' for a paste.
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                End Try

                Try
                    If Chk_DlyBrkUp.Checked = True Then

                        Dim Balance_ColIndex As Integer
                        Dim Balance_RowCount As Long
                        Dim Balance_ClnCount As Integer
                        Dim ColName = "Closing_Balance"
                        Try

                            ' The new "Dr_Or_Cr" header is written one column past the used range.
                            ' Balance_ColIndex keeps the old last column. Balance_ClmIndex is read
                            ' after the header is written, so it takes the widened count and
                            ' points at the new column when the used range starts in column A.
                            Balance_ClnCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                            Balance_RowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Balance_ClnCount + 1).Value = "Dr_Or_Cr"
                            Balance_ColIndex = Balance_ClnCount

                            Dim Balance_ClmIndex As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                            ' For each data row, any minus sign is stripped from the last original
                            ' column and "Cr" is written beside it; otherwise the value is written
                            ' back and marked "Dr". For example, "-2500" becomes "2500" with "Cr",
                            ' while "1200" stays with "Dr". A blank cell has no Value, so ToString
                            ' throws and the per-row Catch skips that row.
                            For i As Long = 2 To Balance_RowCount

                                Try

                                    Dim current_Cell As String = Globals.ThisAddIn.Application.Cells(i, Balance_ColIndex).Value.ToString
                                    If current_Cell.Contains("-") = True Then
                                        Globals.ThisAddIn.Application.Cells(i, Balance_ColIndex).Value = current_Cell.Replace("-", "")

                                        Globals.ThisAddIn.Application.Cells(i, Balance_ClmIndex).value = "Cr"

                                    Else

                                        Globals.ThisAddIn.Application.Cells(i, Balance_ColIndex).Value = current_Cell
                                        Globals.ThisAddIn.Application.Cells(i, Balance_ClmIndex).value = "Dr"

                                    End If
                                Catch ex2 As Exception
                                End Try
                            Next

                        Catch ex As Exception
                        End Try

                        Try
                            If Chk_DisplayNarration.Checked = True Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select()
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()
                            End If

                            With Globals.ThisAddIn.Application.Selection.Font
                                .ColorIndex = Excel.Constants.xlAutomatic
                                .TintAndShade = 0
                            End With

                        Catch ex As Exception
                        End Try

                    End If
                Catch ex As Exception
                End Try

                ' This is the shared end of the normal Extract path: any cut or copy is cleared,
                ' A2 is selected, and every column is re-fitted.
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
' This label is reached by falling through or by the GoTo above, and the steps from here run in
' both cases.
SkipDailyFormat:
                EndProgressBar()
                Try
                    Delete_BillWiseDetailsColumns()
                Catch ex9 As Exception
                End Try
                Try
                    ' With Chk_Trendlines ticked, the column whose row-1 header is "CumTotal" is
                    ' found and deleted. If the header is missing, the Select throws and the Catch
                    ' simply returns to A1.
                    If Chk_Trendlines.Checked = True Then
                        Try

                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            Globals.ThisAddIn.Application.Selection.Find(What:="CumTotal", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                                           , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Dim Deleted_ColName As String = Globals.ThisAddIn.Application.Selection.Address
                            Deleted_ColName = REMOVEALPHA(Deleted_ColName)
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(Deleted_ColName & ":" & Deleted_ColName & "").Delete()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        End Try
                    Else
                        ' Without the ledger-wise option, the sheet is renamed for its register
                        ' type and a running total is built in column H. rowCount1 is taken from
                        ' the used range before H is filled, so the fill stops at the last data
                        ' row.
                        If Chk_Ledgerwise.Checked = False Then
                            Dim rowCount1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                            If TCAAT_SalesRegisterLedgers = "True" Then
                                Try
                                    ' If this name is taken or rejected, the current clock second
                                    ' is appended, giving for example "SalesLedgers_42". If that
                                    ' rename also fails, the exception leaves through the outer
                                    ' Catch, and CumTotal is not built.
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesLedgers"
                                Catch ex As Exception
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesLedgers" & "_" & Now.Second
                                End Try
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
                                    ' For sales, H2 is G2 minus F2, and each later row adds its
                                    ' own G minus F to the row above. For example, F2=100 and G2=0
                                    ' give H2=-100; then F3=0 and G3=30 give H3=-70.
                                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-1]-RC[-2]"
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select()
                                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+(RC[-1]-RC[-2])"
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select()
                                    ' The AutoFill is skipped when rowCount1 is 3, because H3 is
                                    ' then the last row and the destination would be the source
                                    ' cell alone.
                                    If rowCount1 = 3 Then
                                    Else
                                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("H3:H" & rowCount1 & ""))
                                    End If
                                    ' H2 down to the last row is copied and pasted back as values.
                                    ' CumTotal then keeps its numbers without the formulas that
                                    ' refer to F and G.
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H2:H" & rowCount1 & "").Select()
                                    Globals.ThisAddIn.Application.Selection.Copy()
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.AutoFit()

                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                                    ' Called with no arguments, AutoFilter toggles the filter
                                    ' drop-downs on the data region that contains A1.
                                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                                Catch ex As Exception
                                End Try
                            ElseIf TCAAT_PurchaseRegisterLedgers = "True" Then
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseLedgers"
                                Catch ex As Exception
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseLedgers" & "_" & Now.Second
                                End Try
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
                                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                                    ' Purchases reverse the sign: H2 is F2 minus G2, and each
                                    ' later row adds F minus G. With F2=100, G2=0, F3=0 and G3=30,
                                    ' H2 is 100 and H3 is 70.
                                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select()
                                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+(RC[-2]-RC[-1])"
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H3").Select()
                                    If rowCount1 = 3 Then
                                    Else
                                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("H3:H" & rowCount1 & ""))
                                    End If

                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H2:H" & rowCount1 & "").Select()
                                    Globals.ThisAddIn.Application.Selection.Copy()
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select()
                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.AutoFit()

                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try

                Try
                    If Chk_Ledgerwise.Checked = True Then

                        ' In ledger-wise output for either register, column G is moved to C only
                        ' when its header reads exactly "VchType". A sheet laid out any other way
                        ' is left as it is.
                        If TCAAT_SalesRegisterLedgers = "True" Or TCAAT_PurchaseRegisterLedgers = "True" Then
                            Dim Ledg_Crit As String

                            Ledg_Crit = Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Value
                            If Ledg_Crit = "VchType" Then

                                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                                Globals.ThisAddIn.Application.Selection.Cut()
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)

                                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter()


                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Delete()
                Catch ex4 As Exception

                End Try

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            ElseIf TabControl1.SelectedTab.Name = "Monthwise" Then


                ' On the Monthwise tab only the narration flag is set here, so ShowBillWise keeps
                ' whatever value it already had.
                If Chk_DisplayNarration1.Checked = True Then
                    ShowNarr = "Yes"

                ElseIf Chk_DisplayNarration1.Checked = False Then

                    ShowNarr = "No"
                End If



                If Chk_LNParent_Mon.Checked = True Or Chk_LNPrimaryGrp_Mon.Checked = True Or Chk_CLN_Parent_Mon.Checked = True Or Chk_CLN_PrimaryGrp_Mon.Checked = True Then
                    AddingListOfLedgers()
                End If
                MonthlyTab_Code()

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Delete()
                Catch ex4 As Exception

                End Try


            End If

            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The save is reached only when no exception escapes the selected tab's code. On
            ' failure, the Catch reports the error and tries to remove the scratch sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
            ' Only the exception's message is shown. The handler then tries to delete the scratch
            ' sheet with alerts off and ignores any failure.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Delete()

            Catch ex4 As Exception

            End Try
        End Try

        ' This deletion runs after both success and failure. If an earlier attempt already removed
        ' the sheet, this one throws and the error is swallowed.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName & "").Delete()


        Catch ex2 As Exception
        End Try

        ' The form closes before alerts and screen updating are restored, whether the save ran or
        ' the error message was shown. Only the Extract early exit leaves by its own route.
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
