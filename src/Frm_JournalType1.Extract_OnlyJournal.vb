' Builds a grouped debit and credit summary of the active journal sheet and writes it to a new,
' formatted worksheet. One of three radio buttons picks the grouping level: ledger, parent or
' primary group. The matching SQL over the active sheet is stored in gREQryStr before
' FrmResultsEarlyBinding runs, and a FrmNavigate instance then classifies and exports the rows.
' The exported sheet is renamed for its grouping, its sums get comma style, its header row is
' centered and its data rows are sorted. Errors up to and including the rename are reported and
' end the run, while later formatting and sorting errors are ignored.
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    Private Sub Extract_OnlyJournal()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            ' The active sheet's name becomes the query's table as [Name$], so that sheet needs a
            ' header row with Particulars, Parent, PrimaryGroup, DebitAmount and CreditAmount
            ' columns.
            Dim Cur_SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            Dim tQry As String = Nothing
            ' If none of the three options is checked, tQry stays Nothing.
            If Rb_Details_Ext.Checked = True Then
                ' Ledger level gives one row per Particulars within each Parent and PrimaryGroup
                ' pair, with both sums rounded to two places. Count(isnull(...)) counts every row
                ' of the group, blanks included, because IsNull yields True or False rather than
                ' Null.
                tQry = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName," &
                        "Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent],[PrimaryGroup] " &
                        "FROM [" & Cur_SheetName & "$] " &
                        " Group By  [Parent],[PrimaryGroup], [Particulars] Order By [Particulars] Asc"
            ElseIf Rb_Summary_Ext.Checked = True Then
                ' Parent level uses the same sums one level up; this select list has five columns,
                ' so PrimaryGroup comes last.
                tQry = "Select [Parent],Count(isnull([Parent])) as CountOfParent," &
                        "Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[PrimaryGroup] " &
                        "FROM [" & Cur_SheetName & "$] " &
                        " Group By [PrimaryGroup],[Parent] Order By [Parent] Asc"
            ElseIf Rb_Group_Ext.Checked = True Then
                ' PrimaryGroup comes first here, but Parent is still in the Group By, so one
                ' primary group spread over three parents gives three rows.
                tQry = "Select [PrimaryGroup],Count(isnull([PrimaryGroup])) as CountOfPrimaryGroup,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent] " &
                        "FROM [" & Cur_SheetName & "$] " &
                        " Group By [Parent],[PrimaryGroup] Order By [PrimaryGroup] Asc"
            End If
            gREQryStr = tQry
            Dim iSheet As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim Frm As New FrmNavigate
            With Frm
                If FrmResultsEarlyBinding() Then
                    ' An empty first result table ends the run after closing the progress bar,
                    ' before LoadClassify and ExportToExcel are called.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' The sheet that is active after the export is taken as the output sheet, and
                    ' its name is used to reselect it below.
                    iSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(iSheet).Select()
                If Rb_Details_Ext.Checked = True Then
                    Try
                        ' Renaming throws if a sheet with this name already exists; the Catch then
                        ' appends the current second, for example JournalReg_Ext_Details37.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Details"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Details" & Now.Second & ""
                    End Try
                ElseIf Rb_Summary_Ext.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Summary"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Summary" & Now.Second & ""
                    End Try
                ElseIf Rb_Group_Ext.Checked = True Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Group"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Group" & Now.Second & ""
                    End Try
                End If
                ' The final name is kept in Org_SheetName so the sort step addresses this sheet by
                ' whichever name the rename branch produced.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' In all three select lists the two rounded sums are the third and fourth columns,
                ' so C:D gets the Comma number style.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' The B1 header becomes a plain Count in place of CountOfLedgerName, CountOfParent
                ' or CountOfPrimaryGroup.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' Formatting failures here are swallowed, so they never stop the sort step that follows.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The selection runs from A1 to the last contiguous filled cell to its right, which is
            ' the header row, and that row is centered.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        Try
            ' The used-range row count serves as the last data row. With one header and 40 grouped
            ' rows it is 41, which gives the sort range A2:F41.
            Dim Exp_iLastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            If Rb_Details_Ext.Checked = True Then
                With Globals.ThisAddIn.Application
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
                    ' Details output is sorted by column E, which holds Parent, so ledgers sit
                    ' together under their parent. Header is xlNo because row 1 is already outside
                    ' the range.
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=.ActiveSheet.Range("E2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SetRange(.ActiveSheet.Range("A2:F" & Exp_iLastRow & ""))
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Header = XlYesNoGuess.xlNo
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.MatchCase = False
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortMethod = XlSortMethod.xlPinYin
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Apply()
                End With
            ElseIf Rb_Summary_Ext.Checked = True Then
                With Globals.ThisAddIn.Application
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
                    ' Summary output is sorted again by column C, the rounded debit sum, in
                    ' ascending order, which replaces the SQL order by Parent.
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=.ActiveSheet.Range("C2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SetRange(.ActiveSheet.Range("A2:F" & Exp_iLastRow & ""))
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Header = XlYesNoGuess.xlNo
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.MatchCase = False
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortMethod = XlSortMethod.xlPinYin
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Apply()
                End With
            ElseIf Rb_Group_Ext.Checked = True Then
                With Globals.ThisAddIn.Application
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
                    ' Group output is likewise sorted by the debit sum in column C, which replaces
                    ' the SQL order by PrimaryGroup.
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=.ActiveSheet.Range("C2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SetRange(.ActiveSheet.Range("A2:F" & Exp_iLastRow & ""))
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Header = XlYesNoGuess.xlNo
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.MatchCase = False
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortMethod = XlSortMethod.xlPinYin
                    .ActiveWorkbook.Worksheets(Org_SheetName).Sort.Apply()
                End With
            End If

            ' A1 is left selected. Any error in the sort block is ignored, and the run ends
            ' without a message.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub
End Class
