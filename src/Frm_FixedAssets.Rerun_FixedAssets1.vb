' Sends a stored request through Response_TallyRequest, cleans and parses the XML reply, and
' exports the fixed-asset rows it contains to a new Excel worksheet. The reply has its question
' marks and encoded line breaks and quotes stripped, and is then loaded into an XmlDocument,
' falling back to a file when direct parsing fails. Seven value lists under each ENVELOPE are
' paired by position into rows of Dgv_Display. The grid is then copied through the clipboard into
' a sheet inserted after the active one, and that sheet is formatted and renamed. Failures in the
' request or parse stages close the progress bar, show a message and restore ScreenUpdating, while
' most formatting errors are swallowed.
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_FixedAssets
    Inherits Form

    Public Sub Rerun_FixedAssets1()
        Try
            ' Each exit path below, including the error paths, calls EndProgressBar, so the bar
            ' started here is always closed.
            STartProgressBar()

            Dim tsr As String = Nothing
            RequestXML = Nothing

            Dim FAEndYear1 As String = Nothing

            FAEndYear1 = (FAStartYear + 1)

            Try

                ' The shared RequestXML field is loaded from gReSecFld before
                ' Response_TallyRequest runs, and that call takes no arguments.
                RequestXML = gReSecFld

                tsr = Nothing
                tsr = Response_TallyRequest()

                Try
                    ' If the request returned Nothing, Replace throws and the exception is
                    ' swallowed, so tsr stays Nothing and the check after HttpReplace reports that
                    ' no response was received.
                    tsr = tsr.Replace("?", "")

                Catch ex As Exception

                End Try

                Try
                    HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only exceptions thrown by Response_TallyRequest itself reach this handler,
                ' because the Replace and HttpReplace calls are each wrapped in their own Try.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' A VB String compared with Nothing is also True for a zero-length string, so an empty
            ' reply takes this exit as well.
            If tsr = Nothing Then
                EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: No response received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim input As String = tsr
                ' Removes encoded carriage returns, line feeds and quote entities from the raw
                ' text before parsing, so these sequences never reach the cell values.
                Dim expression As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = expression.Replace(input, "")
                tsr = result
            Catch ex As Exception

            End Try

            Try

                Dim xDoc As New XmlDocument
                Try
                    xDoc.Load(New IO.StringReader(tsr))

                Catch ex As Exception
                    ' If the text cannot be parsed directly, GetNewXMLFile is given the reply and
                    ' the document is then read from a fixed file under pfFolderPath. A failure
                    ' there falls through to the outer handler.
                    GetNewXMLFile(tsr)
                    xDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path /ENVELOPE matches only the document element, so the loop below
                ' runs at most once.
                Dim nodeList As XmlNodeList = xDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim SAVCHName As String = Nothing
                ' These seven lists are parallel: the nth entry of each is taken to belong to the
                ' nth display name, so the reply must emit the values in the same order as the
                ' names.
                Dim Savchname_lst As New ArrayList
                Dim SAFARDays As String = Nothing
                Dim SAFARDays_lst As New ArrayList
                Dim SAFARDaysFastly As String = Nothing
                Dim SAFARDaysFastly_lst As New ArrayList
                Dim SAFAROPBAL As String = Nothing
                Dim SAFAROPBAL_lst As New ArrayList
                Dim SAFARADDITIONS As String = Nothing
                Dim SAFARADDITIONS_lst As New ArrayList
                Dim SAFARDEPRN As String = Nothing
                Dim SAFARDEPRN_lst As New ArrayList
                Dim SAFARCLBAL As String = Nothing
                Dim SAFARCLBAL_lst As New ArrayList

                For Each node As XmlNode In nodeList
                    Dim childnodeList1 As XmlNodeList = node.SelectNodes("TNETSAVCHNAME/TNETSAVCHDISPNAME")
                    For Each child As XmlNode In childnodeList1
                        Try
                            SAVCHName = child.InnerText
                            Savchname_lst.Add(SAVCHName)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim childnodeList2 As XmlNodeList = node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS1")
                    For Each child As XmlNode In childnodeList2
                        Try
                            SAFARDays = child.InnerText
                            SAFARDays_lst.Add(SAFARDays)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim childnodeList3 As XmlNodeList = node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS2")
                    For Each child As XmlNode In childnodeList3
                        Try
                            SAFARDaysFastly = child.InnerText
                            SAFARDaysFastly_lst.Add(SAFARDaysFastly)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim childnodeList04 As XmlNodeList = node.SelectNodes("TNETSAFAROPBAL")
                    For Each child As XmlNode In childnodeList04
                        Try
                            SAFAROPBAL = child.InnerText
                            SAFAROPBAL_lst.Add(SAFAROPBAL)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim childnodeList05 As XmlNodeList = node.SelectNodes("TNETSAFARADDITIONS")
                    For Each child As XmlNode In childnodeList05
                        Try
                            SAFARADDITIONS = child.InnerText
                            SAFARADDITIONS_lst.Add(SAFARADDITIONS)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim childnodeList06 As XmlNodeList = node.SelectNodes("TNETSAFARDEPRN")
                    For Each child As XmlNode In childnodeList06
                        Try
                            SAFARDEPRN = child.InnerText
                            SAFARDEPRN_lst.Add(SAFARDEPRN)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim childnodeList07 As XmlNodeList = node.SelectNodes("TNETSAFARCLBAL")
                    For Each child As XmlNode In childnodeList07
                        Try
                            SAFARCLBAL = child.InnerText
                            SAFARCLBAL_lst.Add(SAFARCLBAL)
                        Catch ex As Exception

                        End Try
                    Next


                    ' The row count is driven only by the number of display names. If another list
                    ' is shorter, Item(p) throws and the cell is left empty. For example, with 3
                    ' names but 2 opening balances, row 3 gets no value in column 3.
                    For p As Integer = 0 To childnodeList1.Count - 1

                        ' The grid is not cleared in this method, so any rows already in
                        ' Dgv_Display stay and are exported with the new ones.
                        Dgv_Display.Rows.Add()

                        Try
                            ' Cell indexes 0 to 6 hold the name, two day counts, opening balance,
                            ' additions, depreciation and closing balance. This order matches the
                            ' sheet columns A to G formatted further down.
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = Savchname_lst.Item(p)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = SAFARDays_lst.Item(p)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = SAFARDaysFastly_lst.Item(p)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = SAFAROPBAL_lst.Item(p)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = SAFARADDITIONS_lst.Item(p)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = SAFARDEPRN_lst.Item(p)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = SAFARCLBAL_lst.Item(p)
                        Catch ex As Exception

                        End Try
                    Next

                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            GFName = "FixedAssets_Custom"

            ' Checked before any worksheet is created, so an empty result leaves the workbook
            ' untouched.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("Fixed Asset Analysis: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' Adds a sheet after the currently active one. Excel makes the new sheet active, so
            ' every later ActiveSheet reference means this sheet.
            Dim workSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim sheetname As String = GFName

            Try
                ' The name comes from ListOfSheetNames applied to GFName. If that call or the
                ' rename fails, the sheet keeps the name Excel gave it.
                Dim sheetname1 As String = ListOfSheetNames(sheetname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname1
            Catch
            End Try


            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Dim i As Int32 = 0

            For i = 0 To Dgv_Display.Columns.Count - 1
                ' Header text goes into row 1, one column per grid column, so the pasted data must
                ' start at row 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are left out of the copy because they were already written, and the
                ' copied text is tab-separated by row.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim Allrows As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Allrows, TextDataFormat.UnicodeText)
                ' The target range spans ColumnCount letters and RowCount rows starting at row 2.
                ' For example, 7 columns and 5 rows give A2:G6.
                .Range("A2:" + ConvertToLetter(Dgv_Display.ColumnCount) + CStr(Dgv_Display.RowCount + 1), misValue).Select()
                .Paste()
                ' The user's clipboard is overwritten by the copy and emptied here after the
                ' paste.
                Clipboard.Clear()
            End With

            ' After this release, formatting goes through ActiveSheet rather than the released
            ' reference.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the header row above it.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            For h = 0 To ((Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.select()
                ' Caps any autofitted column at width 80 and turns on wrapping, so long names stay
                ' readable without an extremely wide column.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).select()
            Next

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' Columns C to G hold the numeric values and are right-aligned, while the text
                ' columns A and B are left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                ' D to G are the four amount columns, which get the workbook's Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' Alerts are turned off so the Delete below runs without Excel's confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try

                ' An empty A1 means nothing was written to the sheet, so the worksheet named by
                ' GFName is removed and the user is told no records were found.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete()
                    EndProgressBar()
                    MessageBox.Show("Fixed Asset Analysis: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If

            Catch ex As Exception

            End Try

            Try

                ' Re-centres the header row, since the column-wide alignments applied earlier also
                ' changed row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Catch ex As Exception

            End Try

            ' Restores alerts and screen updating, which were both switched off before the
            ' empty-sheet check.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()

        Catch ex As Exception
            ' Catches anything not handled by the inner blocks, such as failures while creating or
            ' pasting into the worksheet.
            EndProgressBar()
            MessageBox.Show("Fixed Asset Analysis: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try

    End Sub

End Class
