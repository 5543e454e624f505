' Turns the active day-book extract sheet into a purchase-register summary, grouped by ledger,
' parent or primary group according to the checked radio button. The grouping query goes into the
' shared field gREQryStr, along with GFName and the workbook path in s, before FrmNavigate's
' LoadClassify and ExportToExcel run and leave a new active sheet. That sheet is then renamed, its
' amount columns and header are formatted, and its data rows are sorted.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports δ = Microsoft.Office.Interop
Imports System.Resources

Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a purchase-register query for the chosen option, exports it, renames the result
    ''' sheet, formats it and sorts it. An error while building or exporting is reported and stops
    ''' the run; the later stages swallow their own errors, so a failed stage leaves the sheet partly done.
    ''' </summary>
    Private Sub Extract_OnlyPurchase()

        Try
            'Reload Classification
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False


            GlobalVariable1.STartProgressBar()
            ' The name is captured before export because the query reads this sheet as the table
            ' "[Name$]".
            Dim WSName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            Dim ReQry As String = Nothing
            ' If none of the three options is checked, ReQry stays Nothing. Count(isnull(col))
            ' counts every row in a group, because isnull yields True or False and never null.
            If Rb_Details_Ext.Checked = True Then
                ' Gives one row per ledger within each parent and primary group, in columns A to
                ' F: LedgerName, count, debit sum, credit sum, Parent, PrimaryGroup. For example,
                ' two rows for one ledger with debits 100.10 and 50.25 give SumOfDebit 150.35.
                ReQry = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent],[PrimaryGroup] FROM [" + WSName + "$]  Group By  [Parent],[PrimaryGroup], [Particulars] Order By [Particulars] Asc"
            ElseIf Rb_Summary_Ext.Checked = True Then
                ' Gives five columns: Parent, count, debit sum, credit sum, PrimaryGroup.
                ReQry = "Select [Parent],Count(isnull([Parent])) as CountOfParent,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[PrimaryGroup] FROM [" + WSName + "$]  Group By  [PrimaryGroup],[Parent] Order By [Parent] Asc"
            ElseIf Rb_Group_Ext.Checked = True Then
                ' Because it groups by Parent as well, a primary group that appears under two
                ' parents yields two rows.
                ReQry = "Select [PrimaryGroup],Count(isnull([PrimaryGroup])) as CountOfPrimaryGroup,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent] FROM [" + WSName + "$]  Group By  [Parent],[PrimaryGroup] Order By [PrimaryGroup] Asc"
            End If
            gREQryStr = ReQry
            Dim Sheet_long As String = ""

            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim NavgatefrmPreviousSTep As New FrmNavigate
            With NavgatefrmPreviousSTep


                ' If this flag is not set, no export happens and Sheet_long stays empty. The
                ' Sheets lookup below then fails, and the outer handler shows the error.
                If GlobalVariable1.FrmResultsEarlyBinding = True Then
                    ' An empty result ends the progress bar before the message, so it does not
                    ' stay running.
                    If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    NavgatefrmPreviousSTep.LoadClassify()
                    NavgatefrmPreviousSTep.ExportToExcel()
                    ' The exported sheet is active at this point, so its name is recorded here for
                    ' reselection.
                    Sheet_long = Globals.ThisAddIn.Application.ActiveSheet.Name

                End If

            End With

            Try
                Globals.ThisAddIn.Application.Sheets(Sheet_long).Select()
                If Rb_Details_Ext.Checked Then
                    ' If the name is already taken, the current second (0 to 59) is appended, for
                    ' example "PurchaseReg_Ext_Details37". A second collision throws to the outer
                    ' handler.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Details"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Details" & Now.Second
                    End Try
                ElseIf Rb_Summary_Ext.Checked Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Summary"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Summary" & Now.Second
                    End Try

                ElseIf Rb_Group_Ext.Checked Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Group"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Group" & Now.Second
                    End Try
                End If
                ' The sort stage finds the sheet by this final name.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' In every option, columns C and D hold the debit and credit sums.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' The count header is shortened to "Count" in every option. For example,
                ' "CountOfLedgerName" becomes "Count".
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
                ' Rethrowing sends the error to the outer handler, which stops the run with a
                ' message.
                Throw
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last contiguous filled header cell. A blank
            ' header cell would cut the selection short.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

            With Globals.ThisAddIn.Application.Selection

                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()


        Catch ex As Exception

        End Try

        '====Sorting for  Purchase Register  Ext
        Try

            ' This count is taken as the last row, which assumes the used range starts at row 1.
            ' For example, 40 used rows give the sort range A2:F40.
            Dim UsedRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            If Rb_Details_Ext.Checked = True Then

                ' Clearing the fields first keeps keys from an earlier sort of this sheet out of
                ' this one.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort.SortFields.Clear()

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort
                    ' The Details option sorts ascending by column E, which holds Parent.
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, _
                    DataOption:=XlSortDataOption.xlSortNormal)

                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & UsedRowCount & ""))
                    ' The range starts at row 2, so it holds no header row.
                    .Header = XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin

                    .Apply()
                End With
            ElseIf Rb_Summary_Ext.Checked = True Then


                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort.SortFields.Clear()

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort
                    ' The Summary option sorts ascending by column C, which holds SumOfDebit.
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, _
                    DataOption:=XlSortDataOption.xlSortNormal)

                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & UsedRowCount & ""))
                    .Header = XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin

                    .Apply()
                End With

            ElseIf Rb_Group_Ext.Checked = True Then

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort.SortFields.Clear()

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName & "").Sort
                    ' The Group option also sorts ascending by column C, which holds SumOfDebit.
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, _
                    DataOption:=XlSortDataOption.xlSortNormal)

                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & UsedRowCount & ""))
                    .Header = XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin

                    .Apply()
                End With

            End If

            ' Leaves the cursor on A1 after the sort.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception
        End Try


    End Sub
End Class
