' Copies the active ledger sheet to a new sheet named "Det_" plus the original name and adds a
' signed "Gross Total" column to the copy. It then saves the workbook and builds a query for the
' distinct CorrLedgerName values. FrmNavigate exports those names to a temporary sheet. The names
' are read into Ary_DuplicatesLedgerName, pasted as column headers from J1 rightwards, and the
' temporary sheet is deleted. Each header column is filled with the gross totals and then
' narrowed, per name, under an AutoFilter on the third column. Finally the helper columns are
' deleted and the amount columns are formatted.
Imports WINCER_GRD
Imports System.Data
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports WINCER_PF
Imports Microsoft.Office.Interop

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Load_CorrespondingLedgerName_Old()
        Try


            ' The name is read before copying because the copy becomes the active sheet. If any
            ' step here fails, the error is swallowed and the steps below work on whatever sheet
            ' is active.
            Dim sheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

            Globals.ThisAddIn.Application.Sheets(If(sheetName, "")).Select()

            ' Copy the sheet and name the new sheet
            Globals.ThisAddIn.Application.Sheets(If(sheetName, "")).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count))
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Det_" & sheetName

        Catch ex As Exception

        End Try
        ' Row count of the copied sheet. It is reused as the bottom row for the autofill and for
        ' the later AutoFilter range.
        Dim lastrow As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Gross Total"

        Globals.ThisAddIn.Application.Range("I2").Select()
        ' A non-empty F is prefixed with a minus sign and joined with G, and multiplying by 1
        ' turns the text into a number. For example, F=500 with G blank gives "-500", which
        ' becomes -500. F blank with G=300 gives "300", which becomes 300.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CONCATENATE(IF(RC[-3],""-"",""""),RC[-3],RC[-2])*(1)"


        Globals.ThisAddIn.Application.Range("I2").Select()
        Try
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & lastrow & ""))

        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.Range("I2:I" & lastrow & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' End(xlDown) from I2 extends the selection only to the last contiguous filled cell, so a
        ' blank gross total stops the range early.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()

        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' The formulas are replaced with values because columns F and G are deleted near the end.
        ' Live formulas would break at that point.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.Range("I2").Select()

        GFName = "LedgerVoucher"


        Globals.ThisAddIn.Application.ActiveWorkbook.Save()

        s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

        Dim SheetName1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' Grouping on CorrLedgerName returns one row per distinct ledger name. The "[sheet$]"
        ' table refers to the copied sheet, which was saved just above.
        gREQryStr = "SELECT First([" & SheetName1 & "$].[CorrLedgerName]) as [CorrLedgerName] FROM [" & SheetName1 & "$] Group By [" & SheetName1 & "$].[CorrLedgerName]"


        Dim fas As New FrmNavigate

        STartProgressBar()
        With fas
            ' When this returns False or the dataset has no rows, nothing is exported. The active
            ' sheet then stays the copy, and the check after this block exits.
            If FrmResultsEarlyBinding() = True Then

                If cDs.Tables(0).Rows.Count = 0 Then
                Else
                    ' These settings stay off for the rest of the method. As a result, the sheet
                    ' deletion further down runs without a confirmation prompt.
                    Globals.ThisAddIn.Application.DisplayAlerts = False   ' MAKING DISPLAY ALERT FALSE
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    fas.LoadClassify()
                    fas.ExportToExcel()
                    EndProgressBar()
                End If
            Else
                EndProgressBar()
            End If
        End With

        STartProgressBar()
        Dim ResultSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        ' The active sheet is only a different sheet if the export created and activated one, so
        ' otherwise there is nothing to process.
        If ResultSheetName = SheetName1 Then
            EndProgressBar()
            Exit Sub
        End If
        Dim ResultLastRow As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Ary_DuplicatesLedgerName.Clear()
        ' Starts at row 2 to skip the header of the exported sheet. Each value in column A becomes
        ' one entry in the list.
        For rowIndex As Object = 2 To ResultLastRow
            Dim ledgerName As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, 1).Value
            Ary_DuplicatesLedgerName.Add(ledgerName)
        Next

        Globals.ThisAddIn.Application.Range("A2:A" & ResultLastRow & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.Sheets(If(SheetName1, "")).Select()
        Globals.ThisAddIn.Application.Range("J1").Select()
        ' Transpose turns the vertical list of names into a row of headers starting at J1, one
        ' column per ledger name.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
        Globals.ThisAddIn.Application.Cells.Select()
        Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.Range("A1").Select()
        Globals.ThisAddIn.Application.Sheets(ResultSheetName).Delete()
        Globals.ThisAddIn.Application.Sheets(If(SheetName1, "")).Select()

        ' UsedRange.Address has the form "first:last". The code uses REMOVEALPHA of the last part
        ' as the column label of the right edge of the header block.
        Dim usedAddress As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
        Dim addressParts As String() = usedAddress.Split(":")
        Dim lastColumn As String = REMOVEALPHA(addressParts(1))

        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        ' A single copied column pasted into a one-row range spanning several columns fills every
        ' one of those columns. Each ledger column therefore starts with the full list of gross
        ' totals.
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & lastColumn & "2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:" & lastColumn & "").Select()
        Globals.ThisAddIn.Application.Selection.Style = "Comma"

        Try
            Globals.ThisAddIn.Application.Range("C1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            ' For each ledger name, the sheet is filtered to rows whose third column equals that
            ' name. Then every ledger column except the matching one is cleared.
            For idx As Integer = 0 To Ary_DuplicatesLedgerName.Count - 1
                Dim strLedgerName As String = Ary_DuplicatesLedgerName(idx).ToString()
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:=If(strLedgerName, ""), After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim foundAddress As Object = Globals.ThisAddIn.Application.Selection.Address
                foundAddress = REMOVEALPHA(foundAddress)
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & lastColumn & "$" & lastrow & "").AutoFilter(Field:=3, Criteria1:=If(strLedgerName, ""))
                Try
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim columnCount As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    For colIndex As Object = columnCount To 10 Step -1
                        Dim headerText As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = If(strLedgerName, "") Then
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(colIndex).Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colIndex).Value = headerText
                        End If
                    Next
                    ' Row 1 is restyled on every pass of the loop. Errors inside a single pass are
                    ' swallowed so the remaining names still run.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = False
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.Constants.xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                Catch ex As Exception

                End Try
            Next

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & lastColumn & "" & lastrow & "").Select()
                ' ReversePolarity works on the current selection, which is the whole ledger value
                ' grid from J2 to the last column and lastrow.
                ReversePolarity()
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            ' Calling AutoFilter again on C1 switches off the filter that was turned on before the
            ' loop.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Delete()
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ErrorCheckingOptions.NumberAsText = False
            ' Selects Gross Total and every contiguous column to its right, then right-aligns them
            ' and applies the Comma style.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try

    End Sub
End Class
