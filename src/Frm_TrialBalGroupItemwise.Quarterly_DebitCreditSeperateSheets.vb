' Splits the quarterly sheet named by Quarterly_SepShtName into a copy renamed TB_Quarterly_Credit
' and the original renamed TB_Quarterly_Debit, each dropping one block of columns. On each sheet,
' rows blank in all four filter fields 5 to 8 are removed by filtering for blanks and deleting the
' visible rows. Every step acts on the active sheet or selection, so each Select sets the target
' for the lines that follow.
Partial Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    Private Sub Quarterly_DebitCreditSeperateSheets()
        Globals.ThisAddIn.Application.Sheets(Quarterly_SepShtName).Select()

        'Find a row
        Dim rw As Integer
        ' Counted on the source before any deletions, and reused for both sheets because the copy
        ' starts with the same rows.
        rw = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        ' Copy leaves the new sheet active, so the rename and edits below apply to the copy.
        Globals.ThisAddIn.Application.Sheets(Quarterly_SepShtName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
        Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Quarterly_Credit"

        ' Former columns I:M shift into D:H, so fields 5 to 8 (E to H) test what were columns J to
        ' M.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:H").Delete
        ' Selection starts at row 2 so the header row survives the row delete.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:H" & rw & "").Select
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rw & "").AutoFilter(Field:=5, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rw & "").AutoFilter(Field:=6, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rw & "").AutoFilter(Field:=7, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rw & "").AutoFilter(Field:=8, Criteria1:="=")
        ' With the filter on, only visible rows of the selection are deleted, meaning rows blank
        ' in all four filtered columns.
        Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()


        Globals.ThisAddIn.Application.Sheets(Quarterly_SepShtName).Select()

        Globals.ThisAddIn.Application.ActiveSheet.Name = "TB_Quarterly_Debit"

        ' Deleting I:M leaves A:H in place, so fields 5 to 8 test the original columns E to H.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:M").Delete
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:H" & rw & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rw & "").AutoFilter(Field:=5, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rw & "").AutoFilter(Field:=6, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rw & "").AutoFilter(Field:=7, Criteria1:="=")
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rw & "").AutoFilter(Field:=8, Criteria1:="=")
        Globals.ThisAddIn.Application.Selection.EntireRow.Delete()

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
    End Sub

End Class
