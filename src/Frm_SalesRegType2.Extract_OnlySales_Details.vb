' Builds a ledger-wise summary of the sheet named by Deleted_ShtName and lays it out as a sorted,
' formatted worksheet. A SQL query grouping rows by Parent, PrimaryGroup and Particulars, with a
' count and two-decimal debit and credit totals, is stored in gREQryStr before
' FrmResultsEarlyBinding is called. A FrmNavigate instance then classifies the result and exports
' it to a new active sheet. That sheet is renamed, given header and number formatting, sorted on
' column E, and given a frozen header and an AutoFilter.
Imports System.Net.Mime.MediaTypeNames
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports WINCER_PF.Frm_ProgressBar
Imports System.Media
Imports Microsoft.Win32

Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    Private Sub Extract_OnlySales_Details()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()

            ' The query takes its table name from the active sheet, so this sheet must be selected
            ' first.
            Globals.ThisAddIn.Application.Sheets(Deleted_ShtName).Select()

            Dim shtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            ' The sheet name goes into the FROM clause in the Excel table form [name$]. The query
            ' returns one row per distinct Parent, PrimaryGroup and Particulars combination,
            ' ordered by Particulars.
            Dim sSQL As String = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit],Round(Sum([CreditAmount]),2) as [SumOfCredit],[Parent],[PrimaryGroup] FROM [" & shtName & "$]  Group By  [Parent],[PrimaryGroup], [Particulars] Order By [Particulars] Asc"
            gREQryStr = sSQL
            Dim ShtName1 As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim frmNav As New FrmNavigate
            With frmNav
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result ends the run here, so none of the renaming, formatting or
                    ' sorting below happens.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' The exported sheet is left active, and its name is captured so it can be
                    ' reselected below.
                    ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            Try
                Globals.ThisAddIn.Application.Sheets(ShtName1).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesReg_Ext_Details"
                Catch ex As Exception
                    ' Renaming fails if a sheet already has this name, so the first free numbered
                    ' name is taken, e.g. "SalesReg_Ext_Details1".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames("SalesReg_Ext_Details")
                End Try
                ' Org_SheetName keeps the final name, which may be the numbered fallback, so the
                ' sort below can address this sheet.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Replaces the CountOfLedgerName header text in B1.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' A failure before or during export stops the run with a message, and the formatting
            ' blocks after this one do not run. Failures inside the later blocks are ignored
            ' instead.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last contiguous filled cell in row 1, which is
            ' the header row.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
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
            ' When the used range starts at row 1, a count of 51 gives the range A2:F51 below,
            ' which holds 50 data rows.
            Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
                .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & LastRow))
                ' Header is set to xlNo because the range already starts at row 2, so the header
                ' row stays outside the sort.
                .Header = XlYesNoGuess.xlNo
                .MatchCase = False
                .Orientation = Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Applying AutoFilter from A1 covers the block around it and puts filter buttons on
            ' the header row.
            Globals.ThisAddIn.Application.Selection.AutoFilter() 'Add AutoFilter
        Catch ex As Exception

        End Try
    End Sub
End Class
