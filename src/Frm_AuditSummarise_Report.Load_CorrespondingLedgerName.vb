' Builds a per-ledger breakdown of a ledger report in Excel. The active sheet is copied to a
' "Det_" sheet, a signed Gross Total is computed for each row, and each distinct ledger name from
' column C becomes its own column to the right. A temporary sheet holds column C so that repeated
' names can be removed. The remaining names are kept in the class-level list
' Ary_DuplicatesLedgerName and are also pasted back, transposed, as column headers. Every ledger
' column starts as a copy of Gross Total, and then a column C AutoFilter is applied for each
' ledger while the other ledger columns are cleared. Nearly every step acts on the active sheet
' and the current selection, so the order of the Select calls carries state from one step to the
' next.
Imports System.Data.OleDb
Imports System.Linq
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports T_CAAT.GlobalVariable1
Imports System.Data.SqlClient
Imports WINCER_PF

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects ledger names in column C and two amount columns in F and G. Most blocks swallow
    ''' their errors, so later steps run on whatever sheet and selection remain.
    ''' </summary>
    Private Sub Load_CorrespondingLedgerName()

        'Sort into Ledger Name and Remove Duplicate
        Dim Rowcount As Object
        Dim SheetName As String
        Try
            ' Worksheet.Copy with After places the copy last and makes it active, so the rename
            ' targets ActiveSheet. If this block fails, the rest of the method works on the
            ' original sheet.
            SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.Sheets("" & SheetName & "").Select()
            Globals.ThisAddIn.Application.Sheets("" & SheetName & "").Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count))
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Det_" & SheetName
        Catch ex As Exception

        End Try
        Rowcount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Gross Total"
        Globals.ThisAddIn.Application.Range("I2").Select()
        ' RC[-3] and RC[-2] are F and G of the same row. A non-empty, non-zero F gets a minus
        ' sign, the values are joined as text, and multiplying by 1 turns the result into a
        ' number. For example, F=500 with G empty gives -500, and F empty with G=300 gives 300.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CONCATENATE(IF(RC[-3],""-"",""""),RC[-3],RC[-2])*(1)"
        Globals.ThisAddIn.Application.Range("I2").Select()
        Try
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & Rowcount & ""))
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.Range("I2:I" & Rowcount & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' Pasting values over the filled block replaces the formulas with fixed numbers. Without
        ' this, deleting F and G near the end would break them.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)

        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.Range("I2").Select()

        Dim ActivateSheetName As String
        ' Remembered so the method can return here after working on the temporary sheet.
        ActivateSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

        Dim LastRow As Integer
        Try
            LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & LastRow & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            ' The new sheet goes directly after the working sheet and becomes active, so Paste
            ' puts column C into its column A.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ActivateSheetName))
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.CutCopyMode = False
        Catch ex As Exception

        End Try

        STartProgressBar()
        ' MainSheet is the temporary sheet, which is deleted once the distinct names are pasted
        ' back.
        Dim MainSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        Dim LastProductCounts As Object
        Dim cells As Object
        LastProductCounts = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        ' After this loop, Ary_DuplicatesLedgerName holds the first spelling of each distinct
        ' name. Ary_Duplicates collects the cell addresses of later repeats. Row 1, the header, is
        ' skipped.
        Ary_DuplicatesLedgerName.Clear()
        Dim Ary_Duplicates As New ArrayList
        For cells = 2 To LastProductCounts
            Dim dvcounts As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(cells, 1).Value
            ' Names are compared ignoring case, so names that differ only in case count as one
            ' ledger.
            If Ary_DuplicatesLedgerName.Cast(Of String)().Contains(dvcounts, StringComparer.OrdinalIgnoreCase) Then
                Ary_Duplicates.Add("A" & cells & "")
            Else
                Ary_DuplicatesLedgerName.Add(dvcounts)
            End If
        Next

        ' Sorting only sets the order of the filter loop below. The headers pasted later come from
        ' the sheet rows, which stay in first-appearance order.
        Ary_DuplicatesLedgerName.Sort()

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Rows are deleted from the last address back because each deletion shifts the rows
            ' below it up. With repeats at A5 and A7, deleting A5 first would move the second
            ' repeat to row 6, and A7 would hit the wrong row. DisplayAlerts stays off, so the
            ' sheet deletion below also runs without a prompt.
            For Counts As Integer = Ary_Duplicates.Count - 1 To 0 Step -1
                Globals.ThisAddIn.Application.ActiveSheet.Range("" & Ary_Duplicates(Counts).ToString & "").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            Next
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception

        End Try

        Dim LastCounts, LastProductRows As Object
        LastCounts = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.Range("A2:A" & LastCounts & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.Sheets("" & ActivateSheetName & "").Select()
        Globals.ThisAddIn.Application.Range("J1").Select()
        ' Transposing the names from A2 downward into J1 across makes each ledger a column header,
        ' starting right after Gross Total.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
        Globals.ThisAddIn.Application.Cells.Select()
        Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.Range("A1").Select()
        Globals.ThisAddIn.Application.Sheets(MainSheet).Delete()
        Globals.ThisAddIn.Application.Sheets("" & ActivateSheetName & "").Select()

        Dim LedgerUsedRange As Object
        ' UsedRange.Address has the form $A$1:$X$n. The REMOVEALPHA result of the part after the
        ' colon is used below as the last ledger column in range addresses.
        LedgerUsedRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
        Dim LedgerAddress As String() = LedgerUsedRange.Split(":")
        Dim Used_LedgerRange As String = REMOVEALPHA(LedgerAddress(1))

        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()

        ' Pasting one copied column into a one-row selection repeats it in each selected column.
        ' As a result, every ledger column from J onward starts as a full copy of Gross Total.
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & Used_LedgerRange & "2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        'Column Formatting
        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:" & Used_LedgerRange & "").Select()
        Globals.ThisAddIn.Application.Selection.Style = "Comma"

        Dim Index As Integer

        Try

            Globals.ThisAddIn.Application.Range("C1").Select()
            ' Called without arguments, this toggles AutoFilter on. The matching call after the
            ' loop toggles it off again.
            Globals.ThisAddIn.Application.Selection.AutoFilter()

            For Index = 0 To (Ary_DuplicatesLedgerName.Count - 1)
                Dim DailySalesSheetSheetNameDD As String, pastedValue As Object

                DailySalesSheetSheetNameDD = Ary_DuplicatesLedgerName(Index).ToString
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="" & DailySalesSheetSheetNameDD & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                pastedValue = Globals.ThisAddIn.Application.Selection.Address
                pastedValue = REMOVEALPHA(pastedValue)

                ' Field 3 is column C, so only rows whose ledger equals this name stay visible.
                ' The match ignores case, like the duplicate check above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & Used_LedgerRange & "$" & Rowcount & "").AutoFilter(Field:=3, Criteria1:="" & DailySalesSheetSheetNameDD & "")

                Try
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    LastProductRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                    ' Walks from the last used column back to column 10 (J), the first ledger
                    ' column. Each column whose header is not the current ledger is cleared while
                    ' this filter is applied. Its header is read into dvcounts first and written
                    ' back, because clearing the whole column also wipes row 1.
                    For k As Object = LastProductRows To 10 Step -1

                        Dim dvcounts As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value

                        'for Column Heading
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "" & DailySalesSheetSheetNameDD & "" Then
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = dvcounts
                        End If

                    Next k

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

            Dim activeColumn As Char = vbNullChar

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & Used_LedgerRange & "" & Rowcount & "").Select()
                ' ReversePolarity is called with the ledger block from J2 to the last ledger
                ' column selected.
                ReversePolarity()
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Deleting C shifts every later column left, so E:F in the next call are the original
            ' F and G, whose amounts are already merged into Gross Total. After both deletions,
            ' Gross Total is in F and the ledger columns start at G.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Delete()

            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' This is an application-wide Excel setting that hides the number-stored-as-text
            ' warning.
            Globals.ThisAddIn.Application.ErrorCheckingOptions.NumberAsText = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
            ' Selecting from F to the last filled cell on the right covers Gross Total and every
            ' ledger column.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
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
            ' Closes the progress bar when an error escapes the main block, matching the normal
            ' path above.
            EndProgressBar()
        End Try

    End Sub

End Class
