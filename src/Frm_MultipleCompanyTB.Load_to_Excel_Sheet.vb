' Copies the first table of cDs into a new worksheet placed after the last sheet of the active
' workbook, then formats, sorts and filters it. The data goes through a hidden FrmNavigate grid:
' headers are written cell by cell, and the body is copied from the grid to the clipboard and
' pasted below them. The header row is then scanned for the sum, closing debit and closing credit
' columns, whose places drive number styling and the sort key picked from Cbo_OrderBy and the
' ascending or descending option. Most Excel steps act on the active sheet and the current
' selection, so their order matters.
Imports System.Management
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Turning off screen updating and alerts hides the many select steps below and keeps Excel
    ''' prompts from stopping the automation; screen updating is turned back on at the end of the
    ''' header scan.
    ''' </summary>
    Private Sub Load_to_Excel_Sheet()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim NFrm As New FrmNavigate
        Dim NextForm As FrmNavigate
        NextForm = NFrm


        Try
        ' The grid is bound only when the table has rows, so an empty table leaves the grid with
        ' no rows and the user gets the message instead of an empty sheet.
        If cDs.Tables(0).Rows.Count <> 0 Then NFrm.DataGridView1.DataSource = cDs.Tables(0)
        If NFrm.DataGridView1.RowCount = 0 Then

            MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Else

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Passing no Before argument and the last sheet as After appends the new sheet at the
            ' end, and Excel makes it the active sheet, which every ActiveSheet call below relies
            ' on.
            Dim NC As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add( _
                                                                                    , _
                                                                                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets _
                                                                                                (Globals.ThisAddIn.Application.Sheets.Count))
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Consolidate_Result"
            Catch
                ' Sheet names must be unique, so a clash falls back to a suffix of the current
                ' minute, as in "Consolidate_Result_7", counted up by ListOfSheetNames while taken.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Consolidate_Result" & "_" & Now.Minute)
            End Try


            Dim i As Integer = 1
            Dim Cnt As Integer = 1

            ' Header text comes from the table's column names, one per cell in row 1, because the
            ' clipboard copy below leaves headers out.
            For Cnt = 0 To (cDs.Tables(0).Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (Cnt + 1)) = cDs.Tables(0).Columns(Cnt).ToString
            Next

            Dim abc As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            abc.Range("A1", missing).EntireRow.Font.Bold = True


            ' Copying the whole grid as Unicode text without header text gives tab-separated rows,
            ' which Excel splits into cells when they are pasted.
            NFrm.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            NFrm.DataGridView1.SelectAll()
            Dim dataObj As DataObject = NFrm.DataGridView1.GetClipboardContent()
            Dim s As String = dataObj.GetData(DataFormats.UnicodeText)
            Clipboard.SetText(s, TextDataFormat.UnicodeText)

            ' The target spans the grid's columns and its rows shifted down one past the header;
            ' for 5 rows and 4 columns it runs from A2 to row 6 of the column letter
            ' ConvertToLetter returns for 4.
            abc.Range("A2" & ":" & ConvertToLetter(NFrm.DataGridView1.ColumnCount) & CStr(NFrm.DataGridView1.RowCount + 1), missing).Select()

            abc.Paste()
            ' Clearing the clipboard right after the paste removes the copied data from it.
            Clipboard.Clear()
            abc = Nothing

            ' The name is read after any renaming, so temp_sheetnames holds the name actually
            ' used.
            temp_sheetnames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)


            releaseObject1(NC)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            ' The used range is top and left aligned first; the column rules below then override
            ' horizontal alignment for the numeric columns.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' With the group layout, columns A and B stay left aligned and right alignment starts
            ' at column C; otherwise it starts at column B. Either way it stops at column R,
            ' because the selected row is widened to whole columns.
            If Rb_LedgerwithGroup.Checked = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:R2").Select()

            Else

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:R2").Select()

            End If

            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Dim cr As String = Nothing
            Dim dcr As String = Nothing
            Try


                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim acr As String = Nothing
                ' Columns 1 to 50 of the header row are scanned from right to left, so when
                ' several headers match, cr and dcr end up with the leftmost match. The column
                ' reference comes from the selected cell's address passed through REMOVEALPHA and
                ' is reused to select columns and build sort ranges.
                For icr = 50 To 1 Step -1

                    Dim C As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, (icr))
                    acr = C.Value
                    ' An empty header cell gives Nothing, so Contains throws and the catch skips
                    ' that column; the same catch covers any other failure on one column without
                    ' ending the scan.
                    Try
                        If acr.Contains("Sum") Then
                            C = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, (icr))
                            C.Select()
                            Dim ad As Object = Globals.ThisAddIn.Application.Selection.Address
                            ad = REMOVEALPHA(ad)
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & ad & "").entirecolumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        End If
                        ' Headers that contain Cnt_ are left out, so a count column whose name
                        ' also mentions the closing debit or credit is not taken as the amount
                        ' column.
                        If (acr.Contains("Closing_Debit") Or acr.Contains("Cls_Debit")) AndAlso Not acr.Contains("Cnt_") Then
                            C = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, (icr))
                            C.Select()
                            Dim ad As Object = Globals.ThisAddIn.Application.Selection.Address
                            ad = REMOVEALPHA(ad)
                            cr = ad.ToString
                        End If

                        If (acr.Contains("Closing_Credit") Or acr.Contains("Cls_Credit")) AndAlso Not acr.Contains("Cnt_") Then
                            C = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, (icr))
                            C.Select()
                            Dim ad As Object = Globals.ThisAddIn.Application.Selection.Address
                            ad = REMOVEALPHA(ad)
                            dcr = ad.ToString
                        End If
                    Catch ex As Exception

                    End Try
                Next

                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Catch ex As Exception

            End Try

            Try
                Dim sr As String = Nothing
                Dim srT As String = Nothing
                Dim sc As String = Nothing
                Dim ar As String = Nothing


                ' The sort key column follows the Cbo_OrderBy choice; the debit and credit choices
                ' use the columns found in the scan, so if cr holds D, sr becomes D:D and sc
                ' becomes D1.
                If Rb_LedgerwithGroup.Checked = True Then
                    If Cbo_OrderBy.SelectedItem = "Ledger Name" Then
                        sr = "A:A"
                        sc = "A1"
                    ElseIf Cbo_OrderBy.SelectedItem = "Parent" Then
                        sr = "B:B"
                        sc = "B1"
                    ElseIf Cbo_OrderBy.SelectedItem = "Primary Group" Then
                        sr = "C:C"
                        sc = "C1"
                    ElseIf Cbo_OrderBy.SelectedItem = "Closing Debit" Then
                        sr = cr & ":" & cr & ""
                        sc = cr & "1"
                    ElseIf Cbo_OrderBy.SelectedItem = "Closing Credit" Then
                        sr = dcr & ":" & dcr & ""
                        sc = dcr & "1"
                    End If
                    ' The sort range starts at row 2 to keep the header out and runs to row
                    ' 1048576, the last worksheet row, so every pasted row is included.
                    ar = "A2:" & ConvertToLetter(NFrm.DataGridView1.ColumnCount) & "1048576"
                Else
                    If Cbo_OrderBy.SelectedItem = "Ledger Name" Then
                        sr = "A:A"
                        sc = "A1"
                    ElseIf Cbo_OrderBy.SelectedItem = "Closing Debit" Then
                        sr = cr & ":" & cr & ""
                        sc = cr & "1"
                    ElseIf Cbo_OrderBy.SelectedItem = "Closing Credit" Then
                        sr = dcr & ":" & dcr & ""
                        sc = dcr & "1"
                    End If
                    ' Without the group layout the sort range is fixed at columns A to R.
                    ar = "A2:R1048576"
                End If

                Dim sn As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.ActiveSheet.Columns(sr).Select()

                ' If neither option is checked, no sort happens. Any exception while sorting is
                ' swallowed by the empty catch below and leaves the rows in paste order.
                If rb_Ascending.Checked = True Then
                    ' Existing sort fields are cleared first so only this key applies; Header is
                    ' xlNo because the range already starts below the header row.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sn).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sn).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range(sc), SortOn _
                        :=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sn).Sort
                        .setrange(Globals.ThisAddIn.Application.Range(ar))
                        .Header = Excel.XlYesNoGuess.xlNo
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                ElseIf rb_Descending.Checked = True Then

                    ' Same steps as the ascending branch, with descending order.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sn).Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sn).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range(sc), SortOn _
                        :=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sn).Sort
                        .setrange(Globals.ThisAddIn.Application.Range(ar))
                        .Header = Excel.XlYesNoGuess.xlNo
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                End If
            Catch ex As Exception
            End Try

            ' Selecting row 2 before freezing panes freezes everything above it, so the header row
            ' stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            ' AutoFilter on A1 adds filter buttons to the header row; a failure is ignored so the
            ' rest of the sheet still gets finished.
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            ' Columns are fitted again after the header row has been restyled.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Closing this form, updating the menus and then hiding and disposing the navigation
            ' form completes the view.
            Me.Close()
            EnableDisableMenuAfterExcelView()
            NFrm.Hide()
            NFrm.Dispose()
            NextForm = Nothing
            Me.Cursor = Cursors.Default

        End If
        Finally
            ' This runs on every path, including the no-records message and any exception above,
            ' so the hidden form is disposed even when no sheet was built.
            NFrm.Dispose()
        End Try

    End Sub
End Class
