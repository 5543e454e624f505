' Builds a ledger-wise breakdown of the active worksheet inside the Excel add-in, driving Excel
' through the active sheet and selection. The sheet is copied to a "Det_" sheet and given a signed
' Gross Total column. Each distinct value of column C becomes a column header from J onward. Each
' row's total is then kept only under the header that matches its own column C value.
' Ary_DuplicatesLedgerName is filled and sorted here and then drives the per-ledger pass, and
' GlobalVariable1's progress bar is started midway and ended on both the success and the failure
' path.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.MsgBoxResult
Imports System.Net.Mail
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form
#Region "Load_CorrespondingLedgerName"
    Private Sub Load_CorrespondingLedgerName()
        Try
            Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.Sheets(SheetName).Select()
            ' Copying after the last worksheet makes the copy the active sheet, so every later
            ' ActiveSheet call works on the copy. If the copy or the rename fails, the error is
            ' swallowed and the steps below run on whatever sheet is active.
            Globals.ThisAddIn.Application.Sheets(SheetName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count))

            Globals.ThisAddIn.Application.ActiveSheet.Name = "Det_" & SheetName
        Catch ex As Exception
        End Try
        ' Row count is taken before any column is inserted and is reused later for the AutoFilter
        ' range and the ReversePolarity range.
        Dim Rowcnt As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Gross Total"
        Globals.ThisAddIn.Application.Range("I2").Select()
        ' The formula reads columns F and G and gives F a minus sign. For example, F=100 with G
        ' empty gives "-100", then -100 after *(1). F empty with G=250 gives "250", then 250.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CONCATENATE(IF(RC[-3],""-"",""""),RC[-3],RC[-2])*(1)"
        Globals.ThisAddIn.Application.Range("I2").Select()
        Try
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & Rowcnt & ""))
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.Range("I2:I" & Rowcnt & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' Pasting the copied formulas back as values fixes the totals, so they survive the later
        ' deletion of the columns they read.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.Range("I2").Select()
        Dim Sheet_Nm As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Dim currRowcnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & currRowcnt & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            ' A helper sheet is added right after the detail sheet, and column C is pasted into
            ' its column A, header included.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Sheet_Nm))
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.CutCopyMode = False
        Catch ex As Exception
        End Try
        GlobalVariable1.STartProgressBar()
        Dim Sheet_Det As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim Row_cnt As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Ary_DuplicatesLedgerName.Clear()
        Dim DelAry As New ArrayList
        ' Row 1 is the pasted header and is skipped. The first occurrence of each name goes into
        ' the shared list, and the address of every later repeat goes into DelAry.
        For Rowloop As Object = 2 To Row_cnt
            Dim Get_Cell As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(Rowloop, 1).Value
            If Ary_DuplicatesLedgerName.Contains(Get_Cell) = True Then
                DelAry.Add("A" & Rowloop & "")
                GoTo noadd
            Else
                Ary_DuplicatesLedgerName.Add(Get_Cell)
            End If
noadd:
        Next
        ' Only the shared list is sorted. The helper sheet keeps the first-seen order, so the
        ' headers written at J1 follow sheet order while the per-ledger loop follows sorted order.
        Ary_DuplicatesLedgerName.Sort()
        Try
            ' Turning alerts off here also silences the confirmation prompt when the helper sheet
            ' is deleted further down.
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' Rows are deleted from the last recorded address to the first, so each deletion
            ' cannot shift a row that is still waiting to be deleted.
            For RowLoop1 As Integer = DelAry.Count - 1 To 0 Step -1
                Globals.ThisAddIn.Application.ActiveSheet.Range("" & DelAry(RowLoop1).ToString & "").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            Next
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
        End Try

        Dim Row_CntDet As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.Range("A2:A" & Row_CntDet & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.Sheets(Sheet_Nm).Select()
        Globals.ThisAddIn.Application.Range("J1").Select()
        ' Transpose turns the vertical list of unique names into one header per column, starting
        ' at J1.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
        Globals.ThisAddIn.Application.Cells.Select()
        Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.Range("A1").Select()
        ' The helper sheet is deleted once its names have been pasted as headers.
        Globals.ThisAddIn.Application.Sheets(Sheet_Det).Delete()
        Globals.ThisAddIn.Application.Sheets(Sheet_Nm).Select()
        Dim TotRangDet As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
        ' UsedRange.Address has the form "$A$1:$X$500". The part after the colon is cleaned by
        ' REMOVEALPHA, and the result is used below as the last column's letter.
        Dim SpltRange As String() = TotRangDet.Split(":")
        Dim Sold_Nm As String = GlobalVariable1.REMOVEALPHA(SpltRange(1))
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & Sold_Nm & "2").Select()
        ' The copied Gross Total column is pasted across J2 to the last header column, so every
        ' ledger column starts with the same totals.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:" & Sold_Nm & "").Select()
        Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Try
            Globals.ThisAddIn.Application.Range("C1").Select()
            ' The first AutoFilter call on C1 switches the filter on. The identical call near the
            ' end switches it off again.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            For i As Integer = 0 To Ary_DuplicatesLedgerName.Count - 1
                Dim SheetNM As String = Ary_DuplicatesLedgerName(i).ToString
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' If a name is missing from row 1, Find returns nothing and Select throws. That
                ' leaves the whole loop and goes to the outer handler, which only ends the
                ' progress bar.
                Globals.ThisAddIn.Application.Selection.Find(What:="" & SheetNM & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim ColSel As Object = Globals.ThisAddIn.Application.Selection.Address
                ColSel = GlobalVariable1.REMOVEALPHA(ColSel)
                ' Field 3 is column C, so only rows whose column C equals the current name are
                ' shown while columns are cleared.
                Globals.ThisAddIn.Application.ActiveSheet.Range("" & "$A$1:$" & Sold_Nm & "$" & Rowcnt & "").AutoFilter(Field:=3, Criteria1:="" & SheetNM & "")
                Try
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' The loop walks from the last used column down to column 10, which is J. It
                    ' clears every ledger column except the current one.
                    For J As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 10 Step -1
                        Dim Get_Cell As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, J).Value
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, J).Value = SheetNM Then

                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(J).Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            ' ClearContents on the whole column also empties the header in row 1,
                            ' so the header is written back from the value saved before clearing.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, J).Value = Get_Cell
                        End If
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = False
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                Catch ex As Exception

                End Try
            Next
            Dim myChar As Char = vbNullChar
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & Sold_Nm & "" & Rowcnt & "").Select()
                ' ReversePolarity acts on the current selection, which covers the whole ledger
                ' matrix from J2 to the last column and Rowcnt.
                ReversePolarity()
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Column C is removed first, then E:F, which after that shift are the original F and
            ' G. Original A, B, D, E and H end up in A to E, Gross Total in F, and the ledger
            ' columns from G.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Delete()
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ErrorCheckingOptions.NumberAsText = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
            ' Selecting from F to the right covers Gross Total and every ledger column, which then
            ' get right alignment and Comma style.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Any failure in the per-ledger section lands here, so the progress bar is closed even
            ' when the sheet is left half formatted.
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
#End Region
End Class
