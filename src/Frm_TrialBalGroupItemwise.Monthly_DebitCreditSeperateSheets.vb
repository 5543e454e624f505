' Splits one monthly trial balance sheet into a credit sheet and a debit sheet inside the running
' Excel add-in. The credit copy is built first from the untouched source sheet. The source sheet
' itself is then turned into the debit sheet. On each sheet, rows with no figures in columns E to
' P are dropped. Because the source is renamed, no sheet named Monthly_SepShtName remains after
' the routine runs.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Text
Imports System.Data.Common
Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Net.Http

Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assumes the source sheet holds keys in A:C, debit figures in D:P and credit figures in Q:AC,
    ''' with row 1 as the header the AutoFilter uses.
    ''' </summary>
    Private Sub Monthly_DebitCreditSeperateSheets()
        ''''''''''''TB_Monthly_Credit'''''''''''''
        Globals.ThisAddIn.Application.Sheets(Monthly_SepShtName).Select()
        ' The row count is read once here and reused for both sheets, since the copy starts with
        ' exactly the same rows as the source.
        Dim LRTM As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        ' Copying after the active sheet, which is the source itself, places the copy right after
        ' it and makes the copy active, so the following ActiveSheet calls act on the copy.
        Globals.ThisAddIn.Application.Sheets(Monthly_SepShtName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Monthly_Credit"
        ' Removing the 13 columns D:P shifts the 13 credit columns Q:AC left into D:P, so both
        ' sheets end with the same A:P layout.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:P").Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:P" & LRTM & "").Select()
        ' Each filter keeps only rows blank in that column; stacked over fields 5 to 16, visible
        ' rows are those empty in every column from E through P.
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=5, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=6, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=7, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=8, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=9, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=10, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=11, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=12, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=13, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=14, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=15, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=16, Criteria1:="=")
        ' Deleting the selected rows while the filter is active removes the visible rows, which
        ' are the all-blank ones, and leaves the hidden rows that carry figures.
        Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        ' ShowAllData brings back the rows that the filters had hidden.
        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        ''''''''''''TB_Monthly_Debit'''''''''''''
        Globals.ThisAddIn.Application.Sheets(Monthly_SepShtName).Select()
        ' The source is renamed only after the credit copy exists. Doing it earlier would leave
        ' Sheets(Monthly_SepShtName) pointing at nothing.
        Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Monthly_Debit"
        ' The debit sheet keeps A:P and drops the credit block in Q:AC.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("Q:AC").Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:P" & LRTM & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=5, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=6, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=7, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=8, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=9, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=10, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=11, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=12, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=13, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=14, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=15, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$P$" & LRTM & "").AutoFilter(Field:=16, Criteria1:="=")
        Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' Unhides the rows with figures left after the blank-row deletion above.
        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
    End Sub

End Class
