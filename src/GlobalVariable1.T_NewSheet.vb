Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Writes the recordset's field names as a bold header in row 1 of the active sheet and copies
    ''' its records below it. In Consolidate mode column 1 is a "WorkSheetName" column that labels
    ''' every data row with Append_WS_Name, and the fields shift one column right.
    ''' </summary>
    Public Shared Function T_NewSheet(ByVal recordset As Object)

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Dim ncols, rcount, cnt, i As Integer

            ncols = recordset.Fields.Count

            If GFName = "Consolidate" Then
                rcount = recordset.recordcount
                ' Column 1 holds the label and column i holds zero-based field i-2, so with 3
                ' fields, columns 2 to 4 show fields 0 to 2.
                For i = 1 To ncols + 1
                    If i = 1 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = ("WorkSheetName")
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = CStr(recordset.Fields(i - (2)).Name)
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).font.bold = True
                Next

                ' Reads the digits before the first "." of the Excel version, so "16.0" gives 16.
                ' Records are copied only when that number is above 8; otherwise just the header
                ' is written.
                If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).CopyFromRecordset(recordset)
                    ' The labels fill rows 2 to rcount+1, next to the copied records. If
                    ' recordcount is 0 or -1, the loop does not run.
                    For cnt = 1 To rcount
                        Globals.ThisAddIn.Application.ActiveSheet.cells(cnt + 1, 1).value = Append_WS_Name
                    Next
                Else
                End If
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Else
                For i = 1 To ncols
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = (recordset.Fields(i - (1)).Name)
                Next

                If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).CopyFromRecordset(recordset)
                Else
                End If
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            End If
        Catch
            Throw
        End Try

        ' Errors are passed on to the caller; on success this returns 0.
        Return (0)
    End Function
    ''' <summary>
    ''' Appends the recordset below the last used row without clearing the sheet. In Consolidate
    ''' mode no header is written and the rows are labelled with Append_WS_Name; otherwise a header
    ''' row comes first.
    ''' </summary>
    Public Shared Function T_NewSheet1(ByVal recordset As Object)
        Dim ncols, rcount, cnt As Integer
        Dim rowcount As Object

        ' This is the last used row, e.g. 10 means new data starts at row 11.
        rowcount = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
        ncols = recordset.Fields.Count
        rcount = recordset.recordcount

        If GFName = "Consolidate" Then

            If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowcount + 1, 2).CopyFromRecordset(recordset)
                Globals.ThisAddIn.Application.ActiveSheet.cells(rowcount + 1, 1).Interior.ColorIndex = 17
                ' If the last used row is 10 and there are 5 records, rows 11 to 15 get the label.
                For cnt = 1 To rcount
                    Globals.ThisAddIn.Application.ActiveSheet.cells(rowcount + cnt, 1).value = Append_WS_Name
                Next
            Else
            End If
        Else

            For cnt = 1 To ncols
                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowcount + 1, cnt).Value = (recordset.Fields(cnt - (1)).Name)
            Next

            If Val(Mid(Globals.ThisAddIn.Application.Version, 1, InStr(1, Globals.ThisAddIn.Application.Version, ".") - 1)) > 8 Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowcount + 2, 1).CopyFromRecordset(recordset)
                ' Shades column A of the new header row so each appended block is marked.
                Globals.ThisAddIn.Application.ActiveSheet.cells(rowcount + 1, 1).Interior.ColorIndex = 17
            Else
            End If
        End If
        Return (0)
    End Function

End Class
