' Fills the active Excel worksheet with tabular data through the add-in's application object.
' ConvertToRecordset turns a DataTable into a client-side ADODB recordset, and
' NewSheetFromDataTable writes its field names to row 1 and bulk-copies its records from row 2
' with CopyFromRecordset. NewSheet takes an existing recordset and picks a layout from the shared
' GFName value. "AppendFiles" adds a leading WorkSheetName column filled with Append_WS_Name,
' "CombineSheets" formats the header and can insert an extra first column, and any other value
' writes a plain header and data. Each writer colors the tab, autofits columns and copies data
' only when the Excel major version is above 8.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports ADODB
Imports DataTranform = ADODB.DataTypeEnum
Imports System.Reflection


Partial Public Class GlobalVariable1

    'Purpose : Generate a new Worksheet from recordset using ADODB(Datatable)
    Public Shared Function NewSheetFromDataTable(ByVal DT As DataTable)
        ' ConvertToRecordset leaves the cursor on the first record when there are rows, which
        ' matters because CopyFromRecordset copies from the current position.
        Dim rs As ADODB.Recordset = ConvertToRecordset(DT)
        Dim Col As Integer
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        Col = rs.Fields.Count

        For Count = 1 To Col
            ' Fields are zero-based while Excel cells are one-based, so column Count takes field
            ' Count - 1; for example, field 0 goes to A1.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Count).Value = rs.Fields(Count - 1).Name
        Next Count

        ' Takes the text before the first "." of the version string and compares its numeric
        ' value, so "16.0" gives 16 > 8 and the copy runs; otherwise only the header row is
        ' written.
        If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).CopyFromRecordset(rs)
        Else
        End If
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        Return 0
    End Function

    'Purpose : Convert a DataTable to an ADODB Recordset
    Public Shared Function ConvertToRecordset(ByVal inTable As DataTable) As ADODB.Recordset
        Dim result As New ADODB.Recordset
        ' A client-side cursor lets the recordset be built and opened in memory without any
        ' connection.
        result.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Dim resultFields As ADODB.Fields = result.Fields
        Dim inColumns As System.Data.DataColumnCollection = inTable.Columns

        For Each inColumn As DataColumn In inColumns
            ' The ADODB field type is whatever TranslateType returns for the column's .NET type,
            ' the size comes from MaxLength, and columns that allow DBNull become nullable fields.
            resultFields.Append(inColumn.ColumnName, TranslateType(inColumn.DataType), inColumn.MaxLength, If(inColumn.AllowDBNull, ADODB.FieldAttributeEnum.adFldIsNullable, ADODB.FieldAttributeEnum.adFldUnspecified), Nothing)
        Next

        ' Opening with no source or connection gives an empty in-memory recordset with the
        ' appended fields, and the static, optimistic cursor allows AddNew.
        result.Open(Missing.Value, Missing.Value, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, 0)

        For Each dr As DataRow In inTable.Rows
            result.AddNew(Missing.Value, Missing.Value)
            For columnIndex As Integer = 0 To inColumns.Count - 1
                ' Values are copied by position, which lines up because the fields were appended
                ' in column order.
                result.Fields(columnIndex).Value = dr(columnIndex)
            Next
            ' Moving off the new record completes the pending AddNew before the next row is added.
            result.MoveNext()
        Next

        ' The cursor is moved back to the first record, so a caller can read from the current
        ' position.
        If inTable.Rows.Count > 0 Then
            result.MoveFirst()
        End If
        Return result
    End Function


    '''<Summary>
    'Fill the active worksheet with the values of a recordset
    '''</Summary>
    Public Shared Function NewSheet(recordset)
        ' Any exception is swallowed, so the function returns 0 even if writing stopped partway.
        Try
            Dim Col As Integer, Row As Integer, I As Integer
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Col = recordset.Fields.Count
            If GFName = "AppendFiles" Then
                Row = recordset.recordcount
                For I = 1 To Col + 1
                    If I = 1 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "WorkSheetName"
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = recordset.Fields(I - 2).Name
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).font.bold = True
                Next

                If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                    ' Data starts in B2 to keep column A free for the sheet name.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).CopyFromRecordset(recordset)
                    For I = 1 To Row
                        ' Rows 2 through Row + 1 of column A each get Append_WS_Name, one per
                        ' record.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(I + 1, 1).value = Append_WS_Name
                    Next
                Else
                End If
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ElseIf GFName = "CombineSheets" Then
                For I = 1 To Col
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = recordset.Fields(I - 1).Name
                Next
                If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).CopyFromRecordset(recordset)
                Else
                End If
                ' Formatting errors are ignored so that autofit and the optional extra column
                ' still run.
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Extends the selection from A1 to the last contiguous filled header cell on
                    ' its right.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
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
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                ' The setting is compared as the string "True".
                If CombineSheet_IncludeColumnStatus = "True" Then
                    Dim RowCount
                    ' RowCount is taken before the insert, so it covers the header plus the data
                    ' rows of the used range.
                    RowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    ' Inserting at column A shifts all existing data one column to the right.
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CombineSheet_ColName
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        ' Fills column A down to RowCount with the header value; for example,
                        ' RowCount 11 fills A1:A11 so every data row carries it.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & "A" & RowCount & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        Globals.ThisAddIn.Application.CutCopyMode = False
                    Catch ex As Exception

                    End Try
                    ' Copies only the formats of B1 onto A1 so the new header matches the
                    ' formatted header row.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                End If
            Else
                ' Without a recognized GFName, writes a plain header and data, the same way
                ' NewSheetFromDataTable does.
                For I = 1 To Col
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = recordset.Fields(I - 1).Name
                Next
                If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).CopyFromRecordset(recordset)
                Else
                End If

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
End Class
