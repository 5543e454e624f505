' Builds a grouped ledger report from the active day book sheet, then formats and sorts the result
' in Excel. Extract_OnlyPurchase picks one of three grouping queries from the radio buttons and
' stores it, with the workbook path, in shared fields. It then runs FrmResultsEarlyBinding, and
' only when cDs returns rows does FrmNavigate classify and export them. The sheet that is active
' after the export is renamed, formatted and sorted in three separate Try blocks, so a failure in
' one step still lets the later steps run on whatever sheet is active.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Class Frm_PurchaseRegisters
#Region "Only Purchase"
    Private Sub Extract_OnlyPurchase()
        Try
            ' With alerts off, Excel shows no prompts during the query and export, and sheet
            ' changes are not redrawn step by step.
            With Globals.ThisAddIn.Application
                .DisplayAlerts = False
                .ScreenUpdating = False
            End With
            STartProgressBar()

            ' The query reads this sheet through the "[Name$]" table syntax. The active sheet must
            ' therefore hold the day book, with Particulars, DebitAmount, CreditAmount, Parent and
            ' PrimaryGroup headers.
            Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            Dim StrReq As String = Nothing
            ' If none of the three options is checked, StrReq stays Nothing.
            If Rb_Details_Ext.Checked = True Then
                ' Count over IsNull(...) counts every row in the group, because IsNull yields a
                ' boolean and never null. Debit and credit totals are rounded to two places and
                ' sit third and fourth in the select list, which the Comma style on C:D below
                ' relies on.
                StrReq = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent],[PrimaryGroup] FROM [" & SheetName & "$]  Group By  [Parent],[PrimaryGroup], [Particulars] Order By [Particulars] Asc"
            ElseIf Rb_Summary_Ext.Checked = True Then
                StrReq = "Select [Parent],Count(isnull([Parent])) as CountOfParent,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[PrimaryGroup] FROM [" & SheetName & "$]  Group By  [PrimaryGroup],[Parent] Order By [Parent] Asc"
            ElseIf Rb_Group_Ext.Checked = True Then
                StrReq = "Select [PrimaryGroup],Count(isnull([PrimaryGroup])) as CountOfPrimaryGroup,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent] FROM [" & SheetName & "$]  Group By  [Parent],[PrimaryGroup] Order By [PrimaryGroup] Asc"
            End If
            ' The query text and the workbook path are placed in shared fields before
            ' FrmResultsEarlyBinding is called.
            gREQryStr = StrReq
            ' This stays empty when FrmResultsEarlyBinding returns False, so the Select below
            ' fails and the rename and formatting block is skipped.
            Dim s_Sheet As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim newfrmresults As New FrmNavigate()
            With newfrmresults
                If FrmResultsEarlyBinding() = True Then

                    ' With no rows, the progress bar is closed and the method returns before any
                    ' sheet is touched.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    With Globals.ThisAddIn.Application
                        .DisplayAlerts = False
                        .ScreenUpdating = False
                    End With
                    newfrmresults.LoadClassify()
                    newfrmresults.ExportToExcel()
                    ' Whichever sheet is active after ExportToExcel is taken as the output sheet.
                    s_Sheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With

            Try
                Globals.ThisAddIn.Application.Sheets(s_Sheet).Select
                If Rb_Details_Ext.Checked = True Then
                    Try
                        ' A name already in use makes the rename throw. The retry appends the
                        ' current second, 0 to 59, giving for example "PurchaseReg_Ext_Details37".
                        ' If that name is also taken, the outer Catch ends the block.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Details"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Details" & Now.Second
                    End Try
                ElseIf Rb_Summary_Ext.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Summary"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Summary" & Now.Second
                    End Try
                ElseIf Rb_Group_Ext.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Group"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Group" & Now.Second
                    End Try
                End If
                ' The sort step finds the output sheet through this name.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.Columns("C:D").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                ' Replaces the header of the second query column, the CountOf... alias, with a
                ' plain "Count".
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Extends the selection from A1 rightward to the last filled cell before a blank,
            ' which covers the header row.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception

        End Try


        Try
            Dim LastRowb As Integer

            ' The row count is used as the last row, which holds when the used range starts at row
            ' 1. A header plus 40 data rows gives 41, so the sort range is A2:F41.
            LastRowb = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If Rb_Details_Ext.Checked = True Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
                ' In the Details select order, column E is Parent, so ledgers are ordered by
                ' parent, ascending.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                    ' The range starts at row 2 to leave the header out, which is why Header is
                    ' xlNo. Column F covers the widest query, the six columns of Details.
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & LastRowb))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            ElseIf Rb_Summary_Ext.Checked = True Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
                ' In the Summary select order, column C is SumOfDebit, so parents are ordered by
                ' their debit total, ascending. The Group option uses the same key.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & LastRowb))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            ElseIf Rb_Group_Ext.Checked = True Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & LastRowb))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try

    End Sub

#End Region
End Class
