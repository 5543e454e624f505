' Builds a grouped debit and credit extract of the active worksheet at detail, summary or group
' level, chosen by three radio buttons, and writes the result to a new, renamed sheet. The SQL
' text is stored in gREQryStr before FrmResultsEarlyBinding runs, and cDs is checked for rows only
' after it returns True. Once exported, the sheet gets a number style on its sum columns, a
' centred header row and a sort on a column picked by the same radio buttons. Errors up to the
' renaming and styling stop with a message, while errors in centring and sorting are ignored.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Extract_OnlySales()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Call STartProgressBar()

            ' The active sheet's name becomes the query's table as "[name$]", so that sheet must
            ' have the columns Particulars, Parent, PrimaryGroup, DebitAmount and CreditAmount.
            Dim sSheetName As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            GFName = "DayBook_Extract"
            Dim qyStr As String = Nothing, SheetNam As String = ""

            ' Count(isnull(x)) counts every row in a group, including rows whose key is blank,
            ' because IsNull yields True or False and never Null. If no radio button is checked,
            ' qyStr stays Nothing.
            If Rb_Details_Ext.Checked = True Then
                qyStr = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent],[PrimaryGroup] FROM [" & sSheetName & "$]  Group By  [Parent],[PrimaryGroup], [Particulars] Order By [Particulars] Asc"
            ElseIf Rb_Summary_Ext.Checked = True Then
                qyStr = "Select [Parent],Count(isnull([Parent])) as CountOfParent,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[PrimaryGroup] FROM [" & sSheetName & "$]  Group By  [PrimaryGroup],[Parent] Order By [Parent] Asc"
            ElseIf Rb_Group_Ext.Checked = True Then
                qyStr = "Select [PrimaryGroup],Count(isnull([PrimaryGroup])) as CountOfPrimaryGroup,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent] FROM [" & sSheetName & "$]  Group By  [Parent],[PrimaryGroup] Order By [PrimaryGroup] Asc"
            End If
            ' The query text and the workbook path are put into shared fields here, before
            ' FrmResultsEarlyBinding is called.
            gREQryStr = qyStr
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            With (New FrmNavigate)
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result ends the progress bar and exits without creating or renaming
                    ' any sheet.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        Call EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' The export leaves the new sheet active, so its name is taken here. If
                    ' FrmResultsEarlyBinding returns False, SheetNam stays "" and the Select below
                    ' fails into the inner Catch.
                    SheetNam = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(SheetNam).Select()
                If Rb_Details_Ext.Checked = True Then
                    Try
                        ' The rename fails if the name is already taken. The fallback adds the
                        ' current second (0 to 59), e.g. "SalesReg_Ext_Details37", and a further
                        ' clash reaches the inner Catch.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Details"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Details" & Now.Second
                    End Try
                ElseIf Rb_Summary_Ext.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Summary"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Summary" & Now.Second
                    End Try
                ElseIf Rb_Group_Ext.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Group"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Group" & Now.Second
                    End Try
                End If
                ' The final sheet name is kept so the sort below can find this worksheet by name.
                Org_SheetName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
                ' In all three queries, columns C and D hold SumOfDebit and SumOfCredit.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' The B1 header is overwritten with "Count", replacing whichever count alias the
                ' query used.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The selection extends from A1 to the last filled cell before a gap to the right,
            ' which is the header row.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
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

        Try
            ' The used-range row count is taken as the last data row, assuming the data starts at
            ' row 1. For example, a header plus 40 rows gives 41, so the sort range is A2:F41.
            Dim UsedRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            If Rb_Details_Ext.Checked = True Then
                ' In the detail query's column order, E is Parent, so detail rows are sorted by
                ' parent group.
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                    .SortFields.Clear()
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & UsedRowCount))
                    ' The range starts at row 2, so the header is already excluded and no header
                    ' row is declared.
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            ElseIf Rb_Summary_Ext.Checked = True Then
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                    .SortFields.Clear()
                    ' Column C holds SumOfDebit in the summary query, so summary rows are ordered
                    ' by debit total.
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & UsedRowCount))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            ElseIf Rb_Group_Ext.Checked = True Then
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                    .SortFields.Clear()
                    ' The group level also sorts on column C, its SumOfDebit column.
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & UsedRowCount))
                    .Header = Excel.XlYesNoGuess.xlNo
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            End If
            ' A sort failure is swallowed, leaving the sheet in the query's own order.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try
    End Sub
End Class
