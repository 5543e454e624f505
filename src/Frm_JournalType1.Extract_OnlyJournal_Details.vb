' Builds a per-ledger summary from the worksheet named by Deleted_ShtName and lays it out as a
' formatted, sorted, filterable sheet. An SQL query over that sheet groups rows by Particulars
' within Parent and PrimaryGroup and totals the debit and credit amounts. The query and workbook
' path are placed in the shared fields gREQryStr, GFName and s before FrmResultsEarlyBinding runs,
' and its result set cDs is then checked. FrmNavigate exports the result, after which the new
' sheet is renamed, styled, sorted and given a frozen, filtered header.
Imports System.Object
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports System.Management
Imports System.Data.SqlClient
Imports WINCER_GRD
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Threading.Thread
Imports System.Security

Partial Public Class Frm_JournalType1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the name the output sheet actually received, which may carry a seconds suffix, so the
    ''' later sort can address that sheet.
    ''' </summary>
    Dim Org_SheetName As String

#Region "000"

    Private Sub Extract_OnlyJournal_Details()

        Try
            Dim s_ActiveShtName As String

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            STartProgressBar()

            ' The sheet is selected first so the query uses its exact current name.
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName).Select()
            s_ActiveShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "DayBook_Extract"

            ' Jet SQL reads the sheet as the table "name$"; IsNull yields True or False for every
            ' row, so the count covers every row in each group. Sums are rounded to two decimals.
            gREQryStr = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent],[PrimaryGroup] FROM [" + s_ActiveShtName + "$]  Group By  [Parent],[PrimaryGroup], [Particulars] Order By [Particulars] Asc"

            Dim mysheetname As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            Dim DNav1 As New FrmNavigate
            With DNav1
                If FrmResultsEarlyBinding() Then
                    ' An empty first table ends the run with a message and creates no sheet.
                    If cDs.Tables(0).Rows.Count = 0 Then

                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' Whichever sheet is active after ExportToExcel is taken to be the output
                    ' sheet.
                    .LoadClassify()
                    .ExportToExcel()
                    mysheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
            DNav1 = Nothing
            Try
                ' If no export took place, mysheetname is still empty, the selection throws, and
                ' the rethrow sends the error to the outer message box.
                Globals.ThisAddIn.Application.Sheets(mysheetname).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Details"
                Catch ex As Exception
                    ' A failed rename, such as when the name is already taken, appends the current
                    ' second (0 to 59), giving names like JournalReg_Ext_Details37.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "JournalReg_Ext_Details" & Now.Second
                End Try
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                ' In the query's column order, C and D hold the debit and credit sums and B holds
                ' the row count.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()

            Catch ex As Exception
                Throw
            End Try

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' Header formatting is cosmetic, so any failure here is ignored.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The selection runs from A1 rightward to the last contiguous header cell.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlCenter
                .VerticalAlignment = Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        Try

            ' When the used range starts in row 1, its row count is the last row, so 51 rows give
            ' the sort range A2:F51.
            Dim RCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
            ' Column E, the Parent group, is the ascending key. Row 1 stays out of the sort
            ' because the range starts at A2 and Header is xlNo.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & CStr(RCount)))
                .Header = XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Constants.xlBoth
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            ' The header is frozen and row 1 receives an AutoFilter, and errors in this block are
            ' ignored.
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Class
