' Builds a detail sheet that spreads each row's amount into one column per distinct value of
' column C. It copies the active sheet to a "Det_" copy, adds a numeric Gross Total column at I,
' and uses a helper sheet to collect the sorted distinct column C values into
' Ary_DuplicatesLedgerName. Those values become headers from J rightwards, and every row's gross
' total is pasted under all of them. A per-name AutoFilter pass clears non-matching columns, then
' source columns are deleted and the amount block is formatted. Most steps act on the current
' Selection or ActiveSheet, so the order of the Select calls carries the state between steps.
Imports Newtonsoft.Json
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Refills the shared Ary_DuplicatesLedgerName and leaves it sorted. The header loop further
    ''' down walks it in that order, so headers and filter passes line up.
    ''' </summary>
    Private Sub Load_CorrespondingLedgerName()
        Dim ActiveSheetName As String
        Try
            ' Copy makes the new sheet active, so the rename on the next lines applies to the
            ' copy. If any step here fails, the rest of the method runs on whichever sheet is then
            ' active.
            ActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.Sheets(ActiveSheetName).Select()
            Globals.ThisAddIn.Application.Sheets(ActiveSheetName).Copy(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count))
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Det_" & ActiveSheetName
        Catch ex As Exception
        End Try
        ' Inserting a column does not change the row count, so this value still bounds the fill
        ' and filter ranges on this sheet later on.
        Dim LastRow As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select()
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Gross Total"
        Globals.ThisAddIn.Application.Range("I2").Select()
        ' F is RC[-3] and G is RC[-2]. A non-empty F gets a "-" prefix, and *(1) turns the joined
        ' text into a number. For example, F2=500 with G2 blank gives -500, and F2 blank with
        ' G2=300 gives 300.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=CONCATENATE(IF(RC[-3],""-"","""")," & "RC[-3],RC[-2])*(1)"
        Globals.ThisAddIn.Application.Range("I2").Select()
        Try
            ' Fills the formula down to LastRow. A failure is ignored and only I2 keeps a value.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & LastRow & ""))
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.Range("I2:I" & LastRow & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' Pasting values over the formulas freezes them. Otherwise they would break when columns
        ' C, F and G are deleted at the end.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.Range("I2").Select()
        ' Remembers the detail sheet, because the new worksheet added below becomes the active
        ' sheet.
        Dim dbAMTSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim rowscount2 As Integer
        Try
            rowscount2 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1:C" & rowscount2 & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            ' The new sheet is a scratch copy of column C only, used to find its distinct values
            ' in column A.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(dbAMTSheetName))
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.CutCopyMode = False
        Catch ex As Exception
        End Try
        GlobalVariable1.STartProgressBar()
        Dim sheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim LastRowLedgerName As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Ary_DuplicatesLedgerName.Clear()
        Dim list As New ArrayList
        ' For example, A2="X", A3="Y", A4="X" and A5 empty give list {"A4","A5"} and names {X,Y}.
        ' Row 1 is skipped as the header.
        For i = 2 To LastRowLedgerName
            Dim Actval As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Value
            If Actval Is Nothing OrElse Ary_DuplicatesLedgerName.Contains(Actval) Then
                list.Add("A" & i & "")
            Else
                Ary_DuplicatesLedgerName.Add(Actval)
            End If
        Next
        ' The sorted order becomes the left-to-right order of the headers pasted at J1.
        Ary_DuplicatesLedgerName.Sort()
        Try
            ' Alerts stay off for the rest of the method, so the sheet deletion below raises no
            ' confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Deleting from the bottom up keeps the stored addresses of the earlier rows pointing
            ' at the same cells.
            For r = list.Count - 1 To 0 Step -1
                Globals.ThisAddIn.Application.ActiveSheet.Range(list(r).ToString() & "").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            Next
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception

        End Try
        Dim mRow As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.Range("A2:A" & mRow & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.Sheets(dbAMTSheetName).Select()
        Globals.ThisAddIn.Application.Range("J1").Select()
        ' Transpose turns the vertical list of distinct names into one header row starting at J1.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
        Globals.ThisAddIn.Application.Cells.Select()
        Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.Range("A1").Select()
        ' The scratch sheet is no longer needed once its names have been copied.
        Globals.ThisAddIn.Application.Sheets(sheetName).Delete()
        Globals.ThisAddIn.Application.Sheets(dbAMTSheetName).Select()
        ' For an address such as "$A$1:$M$120", the split gives "$M$120". REMOVEALPHA's result is
        ' used as the last column in later ranges.
        Dim ActEntireCol As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
        Dim ArySplit() As String = ActEntireCol.Split(":")
        Dim EndCol As String = Nothing
        EndCol = GlobalVariable1.REMOVEALPHA(ArySplit(1))
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & EndCol & "2").Select()
        ' A single column pasted into the multi-column row J2:EndCol2 is repeated across every
        ' column. Each name column therefore starts with the full gross total of every row.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:" & EndCol & "").Select()
        Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Try
            Globals.ThisAddIn.Application.Range("C1").Select()
            ' AutoFilter called on a selection toggles filtering. This call switches it on, and
            ' the matching call after the loop switches it off.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            For j As Integer = 0 To Ary_DuplicatesLedgerName.Count - 1
                Dim Name As String = Ary_DuplicatesLedgerName(j).ToString()
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="" & Name & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim DspAdd As Object = Globals.ThisAddIn.Application.Selection.Address
                DspAdd = GlobalVariable1.REMOVEALPHA(DspAdd)
                ' Field 3 is column C, so only rows whose C value equals the current name stay
                ' visible.
                Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & EndCol & "$" & LastRow & "").AutoFilter(Field:=3, Criteria1:="" & Name & "")
                Try
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim SRow As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    ' The loop walks from the last used column back to column 10 (J), visiting
                    ' only the name columns.
                    For ColNo As Object = SRow To 10 Step -1
                        Dim Val1 As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value
                        If Not Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value = Name Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColNo).Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            ' Clearing the whole column also wipes row 1, so the saved header is
                            ' written back.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value = Val1
                        End If
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = False
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Constants.xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Constants.xlContext
                        .MergeCells = False
                    End With
                Catch ex As Exception

                End Try
            Next
            Dim TEmp As Char = Nothing
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:" & EndCol & "" & LastRow & "").Select()
                ' The amount block is selected first, and ReversePolarity is called with that
                ' selection in place.
                ReversePolarity()
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Delete()
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' This application-wide setting turns off the error-check flags for numbers stored as
            ' text.
            Globals.ThisAddIn.Application.ErrorCheckingOptions.NumberAsText = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
            ' Extends from column F to the last contiguous filled column, covering Gross Total and
            ' every name column.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Constants.xlRight
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            ' The progress bar is also closed when any step in the outer block fails.
            GlobalVariable1.EndProgressBar()
        End Try

    End Sub
End Class
