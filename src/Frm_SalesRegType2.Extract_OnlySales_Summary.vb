' Builds a summary sheet of the sales register by grouping the rows of the sheet named by
' Deleted_ShtName on PrimaryGroup and Parent, with a row count and debit and credit totals rounded
' to two places. The SQL text goes into the shared gREQryStr, FrmResultsEarlyBinding is then
' called, and its rows are read from cDs. A FrmNavigate form exports those rows to a new sheet.
' That sheet is renamed, formatted, sorted by debit total, and given a frozen header and an
' AutoFilter.
Imports System.Linq
Imports Microsoft.Office
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Management
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form


    Private Sub Extract_OnlySales_Summary()

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' Each early exit below calls EndProgressBar so the bar started here does not stay
            ' open.
            STartProgressBar()
            Globals.ThisAddIn.Application.Sheets("" & Deleted_ShtName).Select()
            ' The active sheet's name is read back so the query can address it as the table
            ' "[name$]".
            Dim oReceivables As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            ' Count(isnull([Parent])) counts every row in a group, because IsNull yields True or
            ' False, never Null. A Parent with three rows gets CountOfParent 3, and a Parent that
            ' appears under two PrimaryGroups gives two result rows.
            Dim sql As String = "Select [Parent],Count(isnull([Parent])) as CountOfParent,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[PrimaryGroup] FROM [" & oReceivables & "$]  Group By  [PrimaryGroup],[Parent] Order By [Parent] Asc"
            gREQryStr = sql
            Dim name As String = ""
            ' s keeps the workbook's full path in shared state.
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim objForm As New FrmNavigate
            With objForm
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result ends the run before any sheet is exported or renamed.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    objForm.LoadClassify()
                    objForm.ExportToExcel()
                    ' The name of whatever sheet is active right after the export is taken as the
                    ' exported sheet.
                    name = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(name).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Summary"
                Catch ex As Exception
                    ' A sheet with this name already exists, so the first free numbered name is
                    ' taken.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames("SalesReg_Ext_Summary")
                End Try
                ' Org_SheetName holds the final name, since the numbered fallback may differ from
                ' the requested one, and the sort below looks the sheet up by it.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                ' The query's column order puts the debit and credit totals in columns C and D.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Overwrites the CountOfParent header in B1 with a shorter label.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
            Finally
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally

        End Try

        ' Errors in the renaming and formatting above are swallowed, so this and the next block
        ' still run on whatever sheet is active.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last filled header cell to the right, so only
            ' the header row is realigned.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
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

            ' The used row count is taken as the last data row. With 40 used rows the sort range
            ' is A2:F40, which leaves the header in row 1 out.
            Dim usedRowRange As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count


            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & Org_SheetName).Sort.SortFields.Clear()
            ' The single sort key is column C, the debit total, in ascending order.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & Org_SheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & usedRowRange))
                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Turns on AutoFilter from A1 over the header row just formatted.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub

End Class
