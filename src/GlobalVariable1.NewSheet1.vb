' Writes a late-bound recordset onto the active Excel sheet, starting on the first row below the
' used range, with a layout chosen by the shared GFName mode. In "AppendFiles" mode each data row
' is tagged in column A with Append_WS_Name. In "CombineSheets" mode a formatted header row is
' written and can optionally be filled down column A with CombineSheet_ColName. In any other mode
' a plain header row and the data are written. NewSheet_Highlight instead pastes records at row 4
' and colours the tab. Data is copied only when Excel's major version is above 8.
Imports System.Windows.Forms.VisualStyles
Imports Microsoft.Office.Interop


Partial Public Class GlobalVariable1

    Public Shared Function NewSheet1(recordset)
        Dim firstRow As Object
        Dim lastRow As Object
        ' This is the last used row. Output starts on the row after it, so existing rows are
        ' kept.
        firstRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
        Dim iFieldCount As Integer
        Dim iRecordcount As Integer
        iFieldCount = recordset.Fields.Count
        iRecordcount = recordset.recordcount

        ' GFName is shared state set elsewhere in the class, and its exact string value picks the
        ' layout.
        If GFName = "AppendFiles" Then

            Try
                ' The major version is the text before the first dot of Application.Version, so
                ' "16.0" gives 16, which passes, while "8.0" skips the copy.
                If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                    ' This mode writes no header row, and column A is left free for the sheet-name
                    ' tag.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 1, 2).CopyFromRecordset(recordset)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(firstRow + 1, 1).Interior.ColorIndex = 17

                    ' With firstRow 10 and 3 records, rows 11 to 13 get the tag. A record count of
                    ' zero or less tags nothing.
                    For i = 1 To iRecordcount

                        Globals.ThisAddIn.Application.ActiveSheet.cells(firstRow + i, 1).value = Append_WS_Name

                    Next
                End If
            Catch ex As Exception
                Throw
            End Try

        ElseIf GFName = "CombineSheets" Then

            ' With "True", headers start at column B to leave room for the name column. With
            ' "False" they start at A. Any other value writes no headers.
            For i = 1 To iFieldCount
                If CombineSheet_IncludeColumnStatus = "True" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 1, i + 1).Value = recordset.Fields(i - 1).Name
                ElseIf CombineSheet_IncludeColumnStatus = "False" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 1, i).Value = recordset.Fields(i - 1).Name
                End If

            Next

            If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                If CombineSheet_IncludeColumnStatus = "True" Then
                    ' The header sits at firstRow+1, so data starts one row below it at
                    ' firstRow+2.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 2, 2).CopyFromRecordset(recordset)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(firstRow + 1, 2).Interior.ColorIndex = 17
                ElseIf CombineSheet_IncludeColumnStatus = "False" Then

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 2, 1).CopyFromRecordset(recordset)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(firstRow + 1, 1).Interior.ColorIndex = 17

                End If
            End If

            Try
                If CombineSheet_IncludeColumnStatus = "True" Then
                    Globals.ThisAddIn.Application.ActiveSheet.cells(firstRow + 1, 2).Select
                ElseIf CombineSheet_IncludeColumnStatus = "False" Then
                    Globals.ThisAddIn.Application.ActiveSheet.cells(firstRow + 1, 1).Select
                End If

                ' The header's first cell is extended right to the last contiguous filled cell, so
                ' styling covers exactly the header row. Any error in this styling block is
                ' ignored.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                    .Select()
                End With

                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlCenter
                    .VerticalAlignment = Excel.Constants.xlBottom
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With

                Globals.ThisAddIn.Application.Selection.Interior.ColorIndex = 17


                ' Selection is returned to A1 so the later steps and the user start from a known
                ' cell.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            If CombineSheet_IncludeColumnStatus = "True" Then

                ' lastRow is measured after the paste, so it includes the newly written records.
                lastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 1, 1).Select()
                ' This places the column-name value in column A of the header row, which becomes
                ' the source for the fill below.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CombineSheet_ColName
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & firstRow + 1 & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    ' With a header at row 11 and 3 records, lastRow is 14, so A11:A14 all receive
                    ' the same value.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & firstRow + 1 & ":A" & lastRow & "").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.CutCopyMode = False
                Catch ex As Exception

                End Try
                ' Copying formats from the B header cell makes the column A header share its bold
                ' and colour.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 1, 2).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 1, 1).Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, _
                    Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            End If
        Else
            ' Default layout: headers start at column A on the first free row, and data follows on
            ' the next row.
            For i = 1 To iFieldCount

                Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 1, i).Value = recordset.Fields(i - 1).Name

            Next
            If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then

                Globals.ThisAddIn.Application.ActiveSheet.Cells(firstRow + 2, 1).CopyFromRecordset(recordset)
                Globals.ThisAddIn.Application.ActiveSheet.cells(firstRow + 1, 1).Interior.ColorIndex = 17

            End If

        End If
        Return 0
    End Function


    Public Shared Function NewSheet_Highlight(recordset)

        Try
            ' Output here starts at the fixed row 4, whatever the sheet already holds.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Dim iFieldCount As Integer
            iFieldCount = recordset.Fields.Count

            If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(4, 1).CopyFromRecordset(recordset)
            End If

            ' Autofit runs after the paste, so column widths fit the new data.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

        Catch ex As Exception
            Throw
        End Try

        Return 0
    End Function

End Class
