' Exports the rows shown in DataGridView1 to a new worksheet in the active Excel workbook and then
' formats that sheet. The sheet is named through ListOfSheetNames. Header text comes from a
' different place for each GFName mode, and the cell values are pasted from the clipboard. Column
' indexes and header markers such as "CountOf", "%_" and "Sum" decide the alignment, the number
' style and, for Classify, which columns are deleted. Screen updating and alerts are turned off
' for the whole run and restored at the end. SecondarySheetName ends up holding the new sheet's
' name.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

#Region "Export to Excel Click"
    Private Sub MenuExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuExcel.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The flags were turned off just above, so the empty-grid exit has to restore them itself.
        ' If it did not, Excel would be left with alerts and screen updating disabled.
        If DataGridView1.RowCount = 0 Then
            MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        Else
        End If
        Dim xlBook As Object
        STartProgressBar()

        ' The first argument (Before) is omitted and the second (After) is the current active
        ' sheet, so the new sheet is inserted right after it. Excel makes an added sheet active,
        ' which is why every later ActiveSheet call targets the new sheet.
        xlBook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

        Dim ab As String = GFName
        Try

            ' Each GSTR2 matching caption in gReintFld maps to a short key. If no caption matches,
            ' ab keeps the value "GSTR2Matching".
            If ab = "GSTR2Matching" Then 'For GSTR 2 Matching

                If gReintFld = "Purchases matching fully with GSTR2" Then
                    ab = "Fully_Matched"
                ElseIf gReintFld = "Purchases not available in GSTR2" Then
                    ab = "Only_In_Primary"

                ElseIf gReintFld = "Purchases available in GSTR2 not available in purchases" Then
                    ab = "Only_In_Secondary"

                ElseIf gReintFld = "Purchases Only In GSTR 2" Then
                    ab = "Avl_In_Pri_Not_In_Sec"
                ElseIf gReintFld = "Purchases Not In GSTR 2" Then
                    ab = "Avl_In_Sec_Not_In_Pri"

                ElseIf gReintFld = "GSTIN Null In Primary" Then
                    ab = "GSTIN_Null_Primary"
                ElseIf gReintFld = "GSTIN Null In Secondary" Then
                    ab = "GSTIN_Null_Secondary"

                ElseIf gReintFld = "Consolidate Matching" Then
                    ab = "Consolidated"
                End If
                Dim sheetname As String
                sheetname = ListOfSheetNames(ab)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
            Else
                Dim sheetname As String
                sheetname = ListOfSheetNames(ab)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
            End If
        Catch
            EndProgressBar()
        End Try

        Dim xlSheet As Object
        ' In these two modes the headers are the grid's own column names. Every other mode reads
        ' them from the first table of cDs.
        If GFName = "Total" Or GFName = "Count" Then
            For i As Integer = 0 To DataGridView1.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DataGridView1.Columns(i).Name
            Next
        ElseIf GFName = "ValidateDuplicates" Then
            ' The last column's name goes to A1 and the others shift one cell right. For example,
            ' columns A,B,C,D give D,A,B,C; at i=3 colCount is 5, which is greater than 4, so that
            ' column is skipped.
            Dim iCount As Integer = 0
            For i As Integer = 0 To cDs.Tables(0).Columns.Count - 1
                Dim colCount As Integer = 0
                iCount = cDs.Tables(0).Columns.Count
                colCount = i + 2
                If colCount > cDs.Tables(0).Columns.Count Then
                    Continue For
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCount) = cDs.Tables(0).Columns(i).ToString()
                End If
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1) = cDs.Tables(0).Columns(iCount - 1).ToString()
        ElseIf GFName = "ValidateExistence" Then
            ' Uses the same shift as above, but A1 takes the second-to-last name and the last
            ' header cell is overwritten with "Remarks". For example, A,B,C,D give C,A,B,Remarks.
            Dim iCount As Integer = 0
            For i As Integer = 0 To cDs.Tables(0).Columns.Count - 1
                Dim colCount As Integer = 0
                iCount = cDs.Tables(0).Columns.Count
                colCount = i + 2
                If colCount > cDs.Tables(0).Columns.Count Then
                    Continue For
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCount) = cDs.Tables(0).Columns(i).ToString()
                End If
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1) = cDs.Tables(0).Columns(iCount - 2).ToString()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCount) = "Remarks"
        Else
            If GFName = "Classify" Then
                Try
                    ' The flags are compared as the string "False". Both passes start writing at
                    ' column 1, so when both flags are "False" the second pass overwrites the
                    ' first. For example, Name, CountOf_X, %_X ends as Name, CountOf_X.
                    If OnlyCount = "False" Then
                        Dim xjk As Integer = 1
                        For i As Integer = 0 To cDs.Tables(0).Columns.Count - 1
                            Dim cjn As String = cDs.Tables(0).Columns(i).ToString()
                            If cjn.Contains("CountOf") Then
                                Continue For
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, xjk) = cDs.Tables(0).Columns(i).ToString()
                                xjk = xjk + 1
                            End If
                        Next
                    Else

                    End If
                Catch ex As Exception

                End Try
                Try
                    If OnlyPercentage = "False" Then

                        Dim xjk As Integer = 1
                        For i As Integer = 0 To cDs.Tables(0).Columns.Count - 1
                            Dim cjn As String = cDs.Tables(0).Columns(i).ToString()
                            If cjn.Contains("%_") Or cjn.Contains("PercentageOf") Then
                                Continue For
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, xjk) = cDs.Tables(0).Columns(i).ToString()
                                xjk = xjk + 1
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try

            Else
                For i As Integer = 0 To cDs.Tables(0).Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = cDs.Tables(0).Columns(i).ToString()

                    Dim strheader As String = cDs.Tables(0).Columns(i).ToString()
                Next
            End If
        End If
        ' Records the zero-based grid indexes of columns tagged "N", "c" or "D". These columns are
        ' right-aligned later.
        Dim arrColIndex As New ArrayList
        Dim clmMNC As DataGridViewColumn
        Try
            For Each clmMNC In DataGridView1.Columns
                If clmMNC.Tag = "N" Or clmMNC.Tag = "c" Or clmMNC.Tag = "D" Then
                    arrColIndex.Add(clmMNC.Index)
                End If

            Next

        Catch ex As Exception
            EndProgressBar()
        End Try
        ' Data starts at row 2 because row 1 holds the headers. A value containing "." is parsed
        ' as Decimal and rewritten in "{0:n}" form both in the grid and on the sheet; for example,
        ' "1234.5" becomes "1,234.50" under a culture that uses a comma group separator.
        For j As Integer = 0 To DataGridView1.Rows.Count - 1
            Dim sTempstr As String = Nothing
            For i As Integer = 0 To DataGridView1.Columns.Count - 1

                Try
                    sTempstr = DataGridView1.Rows(j).Cells(i).Value.ToString()
                    sTempstr = sTempstr.Replace(vbCr, "")

                    If sTempstr.Contains(".") Then
                        Dim dTemp As Decimal = CDec(sTempstr)
                        DataGridView1.Rows(j).Cells(i).Value = String.Format("{0:n}", dTemp)
                        Globals.ThisAddIn.Application.ActiveSheet.cells(j + 2, i + 1) = DataGridView1.Rows(j).Cells(i).Value

                    Else

                        Globals.ThisAddIn.Application.ActiveSheet.cells(j + 2, i + 1) = DataGridView1.Rows(j).Cells(i).Value


                    End If

                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.cells(j + 2, i + 1) = DataGridView1.Rows(j).Cells(i).Value
                End Try
            Next
        Next

        Try
            ' Unmerges every cell on the new sheet, then leaves A1 selected.
            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Selection.UnMerge()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        Catch ex As Exception

        End Try
        xlSheet = Globals.ThisAddIn.Application.ActiveSheet
        Dim misvalue As Object = System.Reflection.Missing.Value
        Dim xlSheet1 As Object = xlSheet
        xlSheet1.Range("A1", misvalue).EntireRow.Font.Bold = True

        ' Copies all grid cells as tab-separated text without headers. Removing every carriage
        ' return turns the row breaks into bare line feeds and drops any CR inside a value.
        DataGridView1.SelectAll()
        DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Dim datatab As String = TryCast(DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
        datatab = datatab.Replace(vbCr, "")
        Clipboard.SetText(datatab, TextDataFormat.UnicodeText)

        ' The paste range starts at A2 and ends at the column ConvertToLetter returns for the
        ' column count, in row RowCount+1. For example, 3 grid rows end at row 4. The paste
        ' overwrites the values written cell by cell above.
        xlSheet1.Range("A2:" & ConvertToLetter(DataGridView1.ColumnCount) & DataGridView1.RowCount + 1, misvalue).Select()

        System.Threading.Thread.Sleep(5000)
        ' Paste puts whatever the clipboard holds at this moment into the selected range, after a
        ' five-second pause on this thread.
        xlSheet1.Paste()


        Clipboard.Clear()

        xlSheet1 = Nothing
        releaseObject1(xlSheet)
        ' Freezing panes with row 2 selected keeps the header row visible while scrolling. Row 1
        ' is centered and bolded after the used range was set to top-left.
        Globals.ThisAddIn.Application.ActiveSheet.tab.colorIndex = 33
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        Globals.ThisAddIn.Application.ActiveSheet.Usedrange.VerticalAlignment = XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.Usedrange.HorizontalAlignment = XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.verticalalignment = XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        Try
            ' Grid indexes are zero-based and Excel columns are one-based, hence the +1.
            For k As Integer = 0 To arrColIndex.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.columns(arrColIndex(k) + 1).select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim Str As String = Nothing

            ' Scans header cells 50 down to 1. Columns whose header contains "Perc", "%_" or "Sum"
            ' get the Comma style on the whole column, located through REMOVEALPHA applied to the
            ' header cell's address. An empty header leaves Str as Nothing, so Contains throws and
            ' the inner Catch skips that column.
            For j As Integer = 50 To 1 Step -1
                Str = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value
                Try
                    If Str.Contains("Perc") Or Str.Contains("%_") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Select
                        Dim lppk As Object = Globals.ThisAddIn.Application.Selection.Address()
                        lppk = REMOVEALPHA(lppk)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & lppk & "").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Else
                        If Str.Contains("Sum") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Select
                            Dim lppk As Object = Globals.ThisAddIn.Application.Selection.Address()
                            lppk = REMOVEALPHA(lppk)
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & lppk & "").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Else

                        End If
                    End If

                Catch ex As Exception


                End Try

            Next
            Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception

        End Try

        Try
            ' Columns are scanned from 20 down to 1 so that deleting one does not shift columns
            ' still to be visited. Percentage columns are removed when OnlyPercentage is "False",
            ' and count columns when OnlyCount is "False". A column with an empty header but a
            ' value in row 2 is also deleted.
            If GFName = "Classify" Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                If OnlyPercentage = "False" Then
                    For j As Integer = 20 To 1 Step -1
                        Dim st3 As String = Nothing

                        st3 = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value
                        ' In Visual Basic, a string compared with Nothing is equal when it is
                        ' Nothing or empty, so blank headers match here too.
                        If st3 = Nothing Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, j).Value <> Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If

                        Else

                            If st3.Contains("%_") Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            ElseIf st3.Contains("PercentageOf") Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                    Next
                End If



                If OnlyCount = "False" Then
                    For j As Integer = 20 To 1 Step -1
                        Dim st4 As String = Nothing
                        st4 = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value
                        If st4 = Nothing Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, j).Value <> Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If

                        Else

                            If st4.Contains("CountOf") Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                    Next
                End If
            End If
            Globals.ThisAddIn.Application.Cells(1, 1).select
        Catch ex As Exception

        End Try
        ' After the form closes, the active sheet is still the exported one, so its name is saved
        ' in SecondarySheetName before Excel's display flags are restored and the menus are
        ' updated.
        EndProgressBar()
        Close()
        SecondarySheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Close()
        EnableDisableMenuAfterExcelView()


        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

#End Region

End Class
