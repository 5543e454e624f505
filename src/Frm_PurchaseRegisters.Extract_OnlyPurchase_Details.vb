' Builds a ledger-level summary of the day-book sheet and turns it into a formatted worksheet. The
' grouped query goes into the shared gREQryStr before FrmResultsEarlyBinding is called, and its
' rows are then checked through cDs. FrmNavigate's LoadClassify and ExportToExcel write the result
' to a new sheet, which is left active. That sheet is renamed and its name is kept in
' Org_SheetName, which the later sort relies on.
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports WINCERLIC.ERP_DatStore
Imports WINCERLIC.PrisarexCustomProperties
Imports WINCERLIC.Persistence
Imports WINCERLIC.ERP_XMLFiles
Imports Microsoft.Office.Interop.Outlook
Imports Application = Microsoft.Office.Core
Imports Microsoft.Ribbon
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Net.Http


Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exports the day-book sheet summarised by ledger to a new sheet, then formats it, sorts it by
    ''' Parent, freezes the header and adds filters. A failed export is reported and ends the run;
    ''' each formatting block swallows its own errors, so later steps still run after one fails.
    ''' </summary>
    Private Sub Extract_OnlyPurchase_Details()
        Dim Shtname As String
        Dim REQryStr As String
        Dim Rslt As String
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False                                         'prj 
            Globals.ThisAddIn.Application.ScreenUpdating = False                                        'prj 
            STartProgressBar()
            ' The source sheet is selected so that its name can be read from ActiveSheet and used
            ' as the "[name$]" table in the OLE DB query.
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName).Select()
            Shtname = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            ' Grouping by Parent, PrimaryGroup and Particulars gives one row per ledger and group
            ' pair, so a ledger listed under two parents yields two rows. IsNull returns True or
            ' False and is never null, so Count counts every row in the group. The output columns
            ' are fixed as A ledger, B count, C debit, D credit, E Parent and F PrimaryGroup, and
            ' the steps below depend on that layout.
            REQryStr = ("Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName," & "Round(Sum([DebitAmount]),2) as [SumOfDebit]," & "Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent],[PrimaryGroup] FROM [" & Shtname & "$]  Group By  [Parent],[PrimaryGroup], [Particulars] Order By [Particulars] Asc")

            ' This must be set before FrmResultsEarlyBinding runs, because that call picks up the
            ' query from this shared field.
            gREQryStr = REQryStr
            Rslt = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim _Frm_Navigate = New FrmNavigate()
            With _Frm_Navigate
                ' If this returns False, Rslt stays empty and selecting it below raises inside the
                ' inner Try, so the rename and column formatting are skipped.
                If FrmResultsEarlyBinding() = True Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    Else
                        Globals.ThisAddIn.Application.DisplayAlerts = False                                         'prj 
                        Globals.ThisAddIn.Application.ScreenUpdating = False                                        'prj 
                        .LoadClassify()
                        .ExportToExcel()
                        ' ExportToExcel leaves the newly written sheet active, so its name is
                        ' captured here.
                        Rslt = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End If
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(Rslt).Select()
                Try
                    ' Excel raises an error if another sheet already has this name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Details"
                Catch ex As Exception
                    ' The fallback adds the current second (0–59), for example
                    ' "PurchaseReg_Ext_Details37". If that name also exists, the error falls to
                    ' the enclosing empty Catch and the rest of the block is skipped.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Ext_Details" & Now.Second
                End Try

                ' The sort below looks up the sheet by this name.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                ' Columns C and D hold the rounded debit and credit sums.
                Globals.ThisAddIn.Application.Columns("C:D").select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' This replaces the query alias CountOfLedgerName in the header.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").select()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()                                                              'prj
            ' The selection extends from A1 to the last contiguous filled header cell on the
            ' right.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()                           'prj
            With Globals.ThisAddIn.Application.Selection                            'prj
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With                            'prj
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        Dim LastRow As Integer
        Try
            ' This is the last row only when the used range starts at row 1. For example, a header
            ' plus 40 ledgers gives 41, so the sort range is A2:F41.
            LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()                         'prj
            ' Column E holds Parent, so ledgers are grouped by parent in ascending order.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2"), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort            'prj
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & LastRow))
                ' The range starts at row 2, so the header is already excluded and none is
                ' declared.
                .Header = Excel.XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter on A1 applies to the contiguous block around it, which adds filters
            ' across the header row.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try
    End Sub
End Class
