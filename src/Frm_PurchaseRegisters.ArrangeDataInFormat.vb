' Fills amounts from a lookup sheet into a columnar sales register sheet, then formats that sheet.
' For each data row, the value in the VchType column and the cell just right of it are matched
' against columns 3 and 4 of the lookup sheet. Each matching lookup row names a header (column 1)
' and gives an amount (column 2). The amount is written with its sign flipped under that header,
' and for non-tax headers it is also written unsigned under Invoice_Value. All reads and writes go
' through ActiveSheet, so the code reselects the right sheet before each access, and the lookup
' sheet is deleted at the end.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub ArrangeDataInFormat()

        ' Every later ActiveSheet call depends on this sheet being active first.
        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()

        Dim EC_RowCell, EC_ColCell, A1, REttext, Subtot, Found As String
        EC_RowCell = ""
        EC_ColCell = ""
        ' Locates the VchType header in row 1, and the column letter returned by REMOVEALPHA picks
        ' which pair of columns holds the match values. Only columns A to F are handled.
        ' Otherwise, or if Find fails and the catch swallows it, EC_RowCell stays empty and every
        ' row keeps REttext and Subtot empty.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="VchType",
                           After:=Globals.ThisAddIn.Application.ActiveCell,
                           LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                           SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext,
                           MatchCase:=False, SearchFormat:=False).Select()
            Found = Globals.ThisAddIn.Application.Selection.Address
            Found = REMOVEALPHA(Found)
            ' Example: VchType in column C gives EC_RowCell "3", so the loop reads Subtot from
            ' column 3 (VchType itself) and REttext from column 4.
            If Found = "A" Then
                EC_RowCell = "1" : EC_ColCell = "2"
            ElseIf Found = "B" Then
                EC_RowCell = "2" : EC_ColCell = "3"
            ElseIf Found = "C" Then
                EC_RowCell = "3" : EC_ColCell = "4"
            ElseIf Found = "D" Then
                EC_RowCell = "4" : EC_ColCell = "5"
            ElseIf Found = "E" Then
                EC_RowCell = "5" : EC_ColCell = "6"
            ElseIf Found = "F" Then
                EC_RowCell = "6" : EC_ColCell = "7"
            End If
        Catch ex As Exception

        End Try

        ' A1 holds the column letter of Invoice_Value and is joined with the row number to build
        ' each write address. This search sits outside any Try, so a missing header raises an
        ' error out of the method.
        A1 = Nothing
        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
        Globals.ThisAddIn.Application.Selection.Find(What:="Invoice_Value",
                       After:=Globals.ThisAddIn.Application.ActiveCell,
                       LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                       SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext,
                       MatchCase:=False, SearchFormat:=False).Select()
        A1 = Globals.ThisAddIn.Application.Selection.Address
        A1 = REMOVEALPHA(A1)

        Try
            ' Scans from row 2 to the used-range row count, since row 1 holds the headers.
            Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            'Find Total Row Text.........................
            For i As Integer = 2 To LastRow
                Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
                REttext = ""
                Subtot = ""
                If EC_RowCell = "1" Then
                    REttext = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                    Subtot = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
                ElseIf EC_RowCell = "2" Then
                    REttext = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                    Subtot = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value
                ElseIf EC_RowCell = "3" Then
                    REttext = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                    Subtot = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 3).Value
                ElseIf EC_RowCell = "4" Then
                    REttext = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value
                    Subtot = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 4).Value
                ElseIf EC_RowCell = "5" Then
                    REttext = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value
                    Subtot = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 5).Value
                ElseIf EC_RowCell = "6" Then
                    REttext = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 7).Value
                    Subtot = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 6).Value
                End If
                ' Each data row is compared with every lookup row from 2 to EC_ShtRowCnt, so the
                ' work grows with the product of both row counts and one data row can collect
                ' several matches.
                For EC_CntRow = 2 To EC_ShtRowCnt
                    Globals.ThisAddIn.Application.Sheets(ShtLookUp).Select()
                    Dim GetjKey, GetjValue As String
                    GetjKey = Globals.ThisAddIn.Application.ActiveSheet.Cells(EC_CntRow, 4).Value
                    GetjValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(EC_CntRow, 3).Value
                    ' A match needs lookup column 4 to equal REttext and lookup column 3 to equal
                    ' Subtot.
                    If REttext = GetjKey Then
                        If Subtot = GetjValue Then
                            Dim KeyName As String
                            KeyName = Globals.ThisAddIn.Application.ActiveSheet.Cells(EC_CntRow, 1).Value
                            Dim TmpData As String
                            TmpData = Globals.ThisAddIn.Application.ActiveSheet.Cells(EC_CntRow, 2).Value
                            ' The data sheet must be active again before the writes below, because
                            ' they go through ActiveSheet.
                            Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
                            Try
                                ' Headers containing IGST, CGST, SGST or Cess skip the
                                ' Invoice_Value write. Any other header writes the amount with
                                ' every minus sign removed, so a later match on the same row
                                ' overwrites an earlier one. An empty KeyName throws here, and the
                                ' catch skips only this write.
                                If KeyName.Contains("IGST") Or KeyName.Contains("CGST") Or KeyName.Contains("SGST") Or KeyName.Contains("Cess") Then

                                Else
                                    Dim TmpData1 As String
                                    TmpData1 = TmpData
                                    If TmpData1.Contains("-") Then
                                        TmpData1 = TmpData1.Replace("-", "")
                                    End If

                                    Globals.ThisAddIn.Application.ActiveSheet.Range(A1 & "" & i & "").Value = TmpData1
                                End If
                            Catch ex As Exception

                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            Try
                                ' Finds the column headed exactly by KeyName. If there is none,
                                ' Select fails and the catch skips the write for this match.
                                Globals.ThisAddIn.Application.Selection.Find(What:="" & KeyName & "",
                               After:=Globals.ThisAddIn.Application.ActiveCell,
                               LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                               SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext,
                               MatchCase:=False, SearchFormat:=False).Select()
                                Dim KeyNameAdd As Object
                                KeyNameAdd = Globals.ThisAddIn.Application.Selection.Address
                                KeyNameAdd = REMOVEALPHA(KeyNameAdd)
                                Dim tmpData2 As String
                                tmpData2 = TmpData
                                ' Flips the sign as text: "-1500" is written as "1500" and "1500"
                                ' as "-1500".
                                If tmpData2.Contains("-") Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & KeyNameAdd & "" & i & "").Value = tmpData2.Replace("-", "")
                                Else
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & KeyNameAdd & "" & i & "").Value = "-" & tmpData2
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

        ' Invoice_Value is searched again because the active sheet changed during the loop.
        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
        Globals.ThisAddIn.Application.Selection.Find(What:="Invoice_Value",
                               After:=Globals.ThisAddIn.Application.ActiveCell,
                               LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole,
                               SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext,
                               MatchCase:=False, SearchFormat:=False).Select()
        Dim InvVal As String
        InvVal = Globals.ThisAddIn.Application.Selection.Address
        InvVal = REMOVEALPHA(InvVal)
        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & InvVal & ":" & InvVal & "").Select()
        ' Extends the selection from the Invoice_Value column to the last contiguous filled column
        ' on its right, and gives all of them the Comma number style.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
        Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        ' With alerts off, the sheet delete goes through without Excel's confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.Sheets(ShtLookUp).Delete


        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' AutoFilter with no arguments toggles the filter on the header row. The call at B1 below
        ' toggles it again, around the header bolding and the column autofit.
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
        With Globals.ThisAddIn.Application.Selection.Font
            .Bold = True
        End With

        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select() : Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        ' Adds two headers in the two columns after ColCnt. Only row 1 is written.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColCnt + 1).Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Taxable_Value"
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColCnt + 2).Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Invoice_Value"

    End Sub

End Class
