' Both routines work on the active sheet through the add-in's Excel application. DeleteCol walks
' the used columns from right to left and deletes empty ones. ExtractVisibleCells copies the
' visible cells of the used range to a new sheet, deletes the sheet named by SheetFileName, and
' gives the new sheet that name, with alerts muted while it does so.
Imports Microsoft.Office.Interop

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub DeleteCol()
        Try

            Dim EndRange As Long
            Dim colCount As Long

            ' Last used column is the first column plus the count minus one, e.g. a range starting
            ' at column 3 with 4 columns ends at column 6.
            EndRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1

            ' Going right to left keeps the indexes still to be visited from shifting when a
            ' column is deleted.
            For colCount = EndRange To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(colCount)) = 0 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCount).value Is DBNull.Value = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colCount).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ExtractVisibleCells()
        Dim previousAlerts As Boolean = Globals.ThisAddIn.Application.DisplayAlerts
        Try
            Globals.ThisAddIn.Application.ActiveSheet.usedrange.specialcells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeVisible).copy()
            Dim strName As String
            Dim SheetName As String
            strName = Globals.ThisAddIn.Application.ActiveSheet.name
            SheetName = strName.Replace("$", "")

            ' Excel caps sheet names at 31 characters, so longer names fall back to a fixed one
            ' before the ListOfSheetNames lookup.
            If SheetName.Length > 31 Then
                SheetName = "CostCategory"
            End If
            SheetName = GlobalVariable1.ListOfSheetNames(SheetName)

            ' The added sheet becomes the active sheet, so the ActiveSheet calls that follow act
            ' on it.
            Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.columns().autofit()
            ' Muting alerts stops the Delete below from prompting; the Finally block restores the
            ' saved setting even on error.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.Sheets(SheetFileName).Delete()
            Globals.ThisAddIn.Application.Sheets(SheetName).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit()

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception
            Throw
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = previousAlerts
        End Try
    End Sub
End Class
