' Fills a columnar register sheet in Excel row by row from a lookup sheet, then formats it. For
' each data row it reads a voucher type and a key value and scans the lookup sheet for rows
' matching both. Each match writes the lookup's column-2 text into the Invoice_Value column and,
' with its sign flipped, into the column whose header equals the lookup's column-1 value. Every
' read and write goes through the active sheet, so the method reselects SalesColumnarOrgSht or
' ShtLookUp before each access. Afterwards it styles the amount columns, deletes the lookup sheet,
' formats the header row and appends two headers after column ColCnt.
Imports WINCER_GRD
Imports WINCER_PF
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads ShtLookUp throughout and deletes it at the end, so it expects that sheet, EC_ShtRowCnt
    ''' and ColCnt to be set up before it is called.
    ''' </summary>
    Private Sub ArrangeDataInFormat4RowWise()
        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
        Dim ColLetter, ColLetter1 As String
        ColLetter = ""
        ColLetter1 = ""
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

            ' Searches row 1 for a whole-cell, case-insensitive "VchType". If it is absent, Find
            ' returns Nothing, the Select throws and the empty Catch swallows it, so ColLetter
            ' stays empty.
            Globals.ThisAddIn.Application.Selection.Find(What:="VchType", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim Vch As String = Globals.ThisAddIn.Application.Selection.Address
            Vch = REMOVEALPHA(Vch)
            ' Maps the REMOVEALPHA result "A" to "F" onto an index from 1 to 6. Any other result
            ' leaves ColLetter empty, and the row loop then reads no cells, so every row keeps
            ' empty keys.
            If Vch = "A" Then
                ColLetter = "1"
                ColLetter1 = "2"
            ElseIf Vch = "B" Then
                ColLetter = "2"
                ColLetter1 = "3"
            ElseIf Vch = "C" Then
                ColLetter = "3"
                ColLetter1 = "4"
            ElseIf Vch = "D" Then
                ColLetter = "4"
                ColLetter1 = "5"
            ElseIf Vch = "E" Then
                ColLetter = "5"
                ColLetter1 = "6"
            ElseIf Vch = "F" Then
                ColLetter = "6"
                ColLetter1 = "7"
            End If
        Catch ex As Exception
        End Try

        Dim ColAdr As String
        ColAdr = Nothing

        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
        ' Unlike the VchType search, this Find is outside any Try, so a missing Invoice_Value
        ' header raises an error to the caller.
        Globals.ThisAddIn.Application.Selection.Find(What:="Invoice_Value", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
        ColAdr = Globals.ThisAddIn.Application.Selection.Address
        ColAdr = REMOVEALPHA(ColAdr)
        Try
            Dim J, rowcount As Integer
            ' The register sheet is still active here, so the count comes from its used range. Row
            ' 1 holds headers, so data starts at row 2.
            rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            For J = 2 To rowcount
                Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
                Dim VchType, IGSTGCGS, InvoiceValue As String
                VchType = ""
                IGSTGCGS = ""
                InvoiceValue = ""
                ' With index n, IGSTGCGS is read from column n, VchType from n+1 and InvoiceValue
                ' from n+5. For example, a result of "B" gives n=2, so columns 2, 3 and 7 are
                ' read.
                If ColLetter = "1" Then
                    VchType = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 2).Value
                    IGSTGCGS = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 1).Value
                    InvoiceValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 6).Value
                ElseIf ColLetter = "2" Then
                    VchType = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 3).Value
                    IGSTGCGS = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 2).Value
                    InvoiceValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 7).Value
                ElseIf ColLetter = "3" Then
                    VchType = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 4).Value
                    IGSTGCGS = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 3).Value
                    InvoiceValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 8).Value
                ElseIf ColLetter = "4" Then
                    VchType = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 5).Value
                    IGSTGCGS = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 4).Value
                    InvoiceValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 9).Value
                ElseIf ColLetter = "5" Then
                    VchType = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 6).Value
                    IGSTGCGS = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 5).Value
                    InvoiceValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 10).Value
                ElseIf ColLetter = "6" Then
                    VchType = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 7).Value
                    IGSTGCGS = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 6).Value
                    InvoiceValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(J, 11).Value
                End If
                ' Scans every lookup row without stopping at the first match, so later matching
                ' rows overwrite cells written by earlier ones. ShtLookUp is reselected on each
                ' pass because a match switches back to the register sheet.
                For y = 2 To EC_ShtRowCnt
                    Globals.ThisAddIn.Application.Sheets(ShtLookUp).Select()
                    Dim LedName1, VchType1, Amt, Ledger, LedName, Amt1 As String
                    VchType1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(y, 4).Value
                    LedName1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(y, 3).Value
                    ' A lookup row matches when its column 4 equals the voucher type and its
                    ' column 3 equals the column-n value. Columns 1 and 2 then supply the target
                    ' header and the text to write.
                    If VchType = VchType1 AndAlso IGSTGCGS = LedName1 Then
                        Ledger = Globals.ThisAddIn.Application.ActiveSheet.Cells(y, 1).Value
                        LedName = Globals.ThisAddIn.Application.ActiveSheet.Cells(y, 2).Value
                        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
                        Try
                            ' Contains is case-sensitive. A ledger containing IGST, CGST, SGST or
                            ' Cess leaves the Invoice_Value cell untouched, and any other ledger
                            ' overwrites it. A Nothing ledger throws here and the error is
                            ' ignored.
                            If (Ledger.Contains("IGST")) Or (Ledger.Contains("CGST")) Or (Ledger.Contains("SGST")) Or (Ledger.Contains("Cess")) Then

                            Else
                                Dim TextValue = LedName
                                If LedName.Contains("-") Then
                                    TextValue = TextValue.Replace("-", "")
                                End If
                                ' The address joins the REMOVEALPHA result for the Invoice_Value
                                ' header with the current row number J.
                                Globals.ThisAddIn.Application.ActiveSheet.Range(ColAdr & "" & J & "").Value = TextValue
                            End If
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Try
                            ' Finds the row-1 header equal to Ledger. If none matches, Select on
                            ' Nothing throws and this row's write is skipped silently.
                            Globals.ThisAddIn.Application.Selection.Find(What:="" & Ledger & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Dim Col = Globals.ThisAddIn.Application.Selection.Address
                            Col = REMOVEALPHA(Col)
                            Dim TextValue = LedName
                            ' Flips the sign as text: "-500" is written as "500" and "500" as
                            ' "-500". Replace removes every hyphen, not only a leading one.
                            If TextValue.Contains("-") Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("" & "" & Col & "" & J & "").Value = TextValue.Replace("-", "")
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Range("" & "" & Col & "" & J & "").Value = "-" & TextValue
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
        Globals.ThisAddIn.Application.Selection.Find(What:="Invoice_Value", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
        Dim address As String
        address = Globals.ThisAddIn.Application.Selection.Address
        address = REMOVEALPHA(address)
        ' Selects whole columns from Invoice_Value rightward to where End(xlToRight) stops and
        ' gives them the Comma style.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & address & ":" & address & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
        Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' Turns off the confirmation prompt that deleting a sheet would otherwise raise, so the
        ' deletion needs no user input.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.Sheets(ShtLookUp).Delete()
        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        ' Bolds the header row from A1 to where End(xlToRight) stops.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
        Globals.ThisAddIn.Application.Selection.Font.Bold = True
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        ' Widens every column of the register sheet to fit its contents.
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' Appends two header cells immediately after the first ColCnt columns of row 1. This
        ' method writes no values beneath them.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColCnt + 1).Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Taxable_Value"
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColCnt + 2).Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Invoice_Value"
    End Sub

End Class
