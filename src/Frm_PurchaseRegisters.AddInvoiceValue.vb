' Fills the Taxable_Value column of the sheet named by SalesColumnarOrgSht with amounts taken from
' the sheet named by GSTR2_SalesSht. First it filters the GSTR2 sheet to rows flagged TRUE in
' column H and copies them to a new sheet. It then reshapes that copy so columns C and D hold a
' key pair and column E holds a computed difference. Next, for each data row of the columnar
' sheet, it looks for an extract row with the same pair and writes the unsigned difference into
' Taxable_Value. Every step works through Select and ActiveSheet, so each one depends on which
' sheet the step before left active.
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports WINCER_PF
Imports System.Data.OleDb

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub AddInvoiceValue()
        Dim Rowcnt As Integer
        Globals.ThisAddIn.Application.Sheets(GSTR2_SalesSht).Select()
        Rowcnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        ' Field 8 is column H, so only header and rows whose H cell reads TRUE stay visible across
        ' A to H.
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & Rowcnt & "").AutoFilter(Field:=8, Criteria1:="TRUE")
        Try

            GFName = "Sales_Columnar"
            GlobalVariable1.LoadGlobalVariables()
            ' Copying only visible cells carries the header plus the filtered rows into the
            ' clipboard for the paste onto the new sheet.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange().specialcells(Excel.XlCellType.xlCellTypeVisible).Copy()
            Dim Ename As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim newEname As String = Ename.Replace("$", "")

            newEname = newEname + "_EC"
            ' Excel caps sheet names at 31 characters, so a long name falls back to a fixed one
            ' before ListOfSheetNames yields the final name.
            If newEname.Length > 31 Then
                newEname = "ExtractVisibleCells"
            End If
            newEname = ListOfSheetNames(newEname)
            ' Sheets.Add makes the new sheet active, which is why the Paste, rename and formatting
            ' that follow land on it.
            Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Globals.ThisAddIn.Application.ActiveSheet.name = newEname
            Globals.ThisAddIn.Application.CutCopyMode = (False)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Catch ex As Exception
        End Try


        ' Read from whichever sheet is now active, normally the new extract sheet.
        Rowcnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()
        ' Removing G:H drops the TRUE/FALSE flag column, leaving data in A:F.
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DRCR"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' In R1C1 form this is column F minus column E; for example E2=100 and F2=118 give 18,
        ' while E2=118 and F2=100 give -18.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-1]-RC[-2]"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        Try

            ' With only a header row the destination becomes G2:G1 and the fill fails; the empty
            ' Catch lets the method carry on.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & Rowcnt))
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & Rowcnt & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()

        ' Pasting values over the formulas freezes the differences, so they survive the deletion
        ' of E:F below.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = (False)
        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
        ' After this the difference sits in column E, which the matching loop reads as the amount,
        ' while C and D stay as the key columns.
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.AutoFit()


        Dim Sheetname As String
        Sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name

        Dim txnCount As Integer
        ' Bounds the inner search; it must be read while the extract sheet is still active.
        txnCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()

        Dim VchTypeLoc As String = ""
        Dim TaxableVlueLoc As String = ""
        Try

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            ' Whole-cell, case-insensitive search of row 1; if VchType is absent, Find returns
            ' Nothing, Select throws, and both locations stay empty.
            Globals.ThisAddIn.Application.Selection.Find(What:="VchType", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

            Dim value As String = Globals.ThisAddIn.Application.Selection.Address
            value = GlobalVariable1.REMOVEALPHA(value)
            ' VchTypeLoc is the column number of the VchType header and TaxableVlueLoc the one
            ' after it, so "C" gives 3 and 4. Only columns A to F are mapped; any other leaves
            ' both empty, so the pair compared below is two empty strings.
            If value = "A" Then
                VchTypeLoc = "1"
                TaxableVlueLoc = "2"
            ElseIf value = "B" Then
                VchTypeLoc = "2"
                TaxableVlueLoc = "3"
            ElseIf value = "C" Then
                VchTypeLoc = "3"
                TaxableVlueLoc = "4"
            ElseIf value = "D" Then
                VchTypeLoc = "4"
                TaxableVlueLoc = "5"
            ElseIf value = "E" Then
                VchTypeLoc = "5"
                TaxableVlueLoc = "6"
            ElseIf value = "F" Then
                VchTypeLoc = "6"
                TaxableVlueLoc = "7"
            End If
        Catch ex As Exception
        End Try
        Dim GrosstxnAmountLoc As String = Nothing

        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
        ' This search has no Try around it, so a missing Taxable_Value header raises out of the
        ' method.
        Globals.ThisAddIn.Application.Selection.Find(What:="Taxable_Value", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder _
:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
        GrosstxnAmountLoc = Globals.ThisAddIn.Application.Selection.Address
        ' The result is later joined with a row number to address a cell, so it serves as a column
        ' reference.
        GrosstxnAmountLoc = GlobalVariable1.REMOVEALPHA(GrosstxnAmountLoc)
        Try
            Dim iRows As Integer
            Dim cRow As Integer
            iRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
            ' Starts at 2 because row 1 holds headers.
            For cRow = 2 To iRows
                processThread.Show("Arranging the data in the row of " & cRow & " out of " & iRows & " in to coumnar format...Please Wait")
                Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
                Dim salesv As String = ""
                Dim taxv As String = ""
                If VchTypeLoc = "1" Then
                    ' taxv comes from the VchType column and salesv from the column to its right,
                    ' matching extract columns C and D respectively.
                    salesv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 2).Value
                    taxv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 1).Value
                ElseIf VchTypeLoc = "2" Then
                    salesv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 3).Value
                    taxv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 2).Value
                ElseIf VchTypeLoc = "3" Then
                    salesv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 4).Value
                    taxv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 3).Value
                ElseIf VchTypeLoc = "4" Then
                    salesv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 5).Value
                    taxv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 4).Value
                ElseIf VchTypeLoc = "5" Then
                    salesv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 6).Value
                    taxv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 5).Value
                ElseIf VchTypeLoc = "6" Then
                    salesv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 7).Value
                    taxv = Globals.ThisAddIn.Application.ActiveSheet.Cells(cRow, 6).Value
                End If
                Dim row As Integer
                ' Every extract row is checked with no early exit, so when several rows share the
                ' pair the last match's amount is what remains written.
                For row = 2 To txnCount
                    Globals.ThisAddIn.Application.Sheets(Sheetname).Select()
                    Dim sheetSalesv As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(row, 4).Value
                    Dim sheetTaxv As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(row, 3).Value
                    ' Both sides are compared in their text form.
                    If salesv = sheetSalesv Then
                        If taxv = sheetTaxv Then
                            Dim amt As String
                            amt = Globals.ThisAddIn.Application.ActiveSheet.Cells(row, 5).Value
                            ' Stripping "-" keeps the magnitude, so "-18" becomes "18". An empty E
                            ' cell leaves amt as Nothing, and Contains then throws into the Catch.
                            If amt.Contains("-") Then
                                amt = amt.Replace("-", "")
                            End If
                            Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
                            ' Example: columnar row 5 with VchType in B holding "X" and C holding
                            ' "Y" matches an extract row with C="X", D="Y", E="-18", and "18" is
                            ' written to Taxable_Value in row 5.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(GrosstxnAmountLoc & cRow).Value = amt
                        End If
                    End If
                Next
                ' The progress window is shown for each outer row and closed after its inner
                ' search.
                processThread.Close()
            Next cRow
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ' Alerts are turned off so the sheet deletions do not stop for confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Sheetname).Delete()
            Globals.ThisAddIn.Application.Sheets(GSTR2_SalesSht).Delete()
        Catch ex As Exception
            ' The same cleanup runs on error, so rows processed before the failure keep their
            ' values and later rows stay untouched.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(Sheetname).Delete()
            Globals.ThisAddIn.Application.Sheets(GSTR2_SalesSht).Delete()
        End Try
        ' Restores alerts after either path of the Try.
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub


End Class
