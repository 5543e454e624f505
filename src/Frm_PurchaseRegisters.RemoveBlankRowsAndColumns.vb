Partial Public Class Frm_PurchaseRegisters
    Inherits Form

    ''' <summary>
    ''' Removes any rows from the current sheet that have blank values in the "C" column. Blank values
    ''' are empty strings.
    ''' </summary>
    Private Sub RemoveBlankRows()
        ' Walk bottom-up so deleting a row never shifts a row that has not been checked yet.
        For i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count To 1 Step -1
            ' An empty cell yields Nothing, and VB compares Nothing equal to "", so empty cells
            ' also count as blank.
            Dim c As String = Globals.ThisAddIn.Application.ActiveSheet.Range("C" & i & "").Value
            If c = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("C" & i & "").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Delete()
            End If
        Next
        ' Leave the selection at A1 rather than on the last deleted row.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub


    ''' <summary>
    ''' Deletes every column with no non-empty cell, last to first so deletions don't shift
    ''' unchecked columns.
    ''' </summary>
    Private Sub RemoveBlankColumns()
        Dim iRefColNumber As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns().Count - 1

        ' Walk the used columns from last to first
        For iCounter As Long = iRefColNumber To 1 Step -1

            ' Check if Column is completely blank
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(iCounter)) = 0 Then
                ' 0 => Blank Column; Delete
                Globals.ThisAddIn.Application.ActiveSheet.Columns(iCounter).EntireColumn.Delete()
            End If
        Next iCounter
    End Sub
    Private Sub DeleteColumns()
        Try
            Dim iRefColNumber As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns().Count - 1
            For iCounter As Long = iRefColNumber To 1 Step -1
                Dim searchValue As String = If(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iCounter).Value, "")
                ' If the header contains any of the specified keywords and the column holds nothing else, delete the column

                If searchValue.Contains("Stock_Item") Or searchValue.Contains("Qty") Or searchValue.Contains("RateValue") Or searchValue.Contains("Value") Then
                    ' A count of 1 means the header is the column's only non-empty cell.
                    If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(iCounter)) = 1 Then
                        If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCounter).value Is Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iCounter).EntireColumn.Delete()

                        End If
                    End If

                End If


            Next iCounter
        Catch ex As Exception

        End Try

    End Sub


End Class
