' Fetches the Negative Ledgers report from Tally as XML, lists each ledger with its closing debit
' and credit amounts in the form's grid, and then writes that grid to a new Excel worksheet.
' Control runs in one pass through NegativeLedger: it builds the request, gets the reply through
' Response_TallyRequest, cleans and parses it, and fills Dgv_Display and
' Ary_Exception_NegativeLedger. It then logs the run unless it is a rerun, copies the grid to the
' sheet through the clipboard and formats it. State is shared through module-level values such as
' RequestXML, gReSecFld, GFName and the activity-log fields. Most steps sit in their own Try
' blocks with empty Catches, so a failing step is skipped and the next one still runs.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports System.Text.RegularExpressions
Partial Public Class Frm_NegativeLedger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Errors in most steps are swallowed where they occur. Only a date mismatch, a connection
    ''' failure, a parse failure (rethrown to the outer Catch) or an Excel error outside the guarded
    ''' blocks shows a message box and stops the run.
    ''' </summary>
    Sub NegativeLedger()
        ' Screen updating stays off while the sheet is built; the outer Catch turns it back on
        ' when the run fails.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so equal dates pass. The dates are not put into
            ' the request built below.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' Cleared at the start so the list holds only names from this run; each ledger name parsed
        ' below is appended to it.
        Ary_Exception_NegativeLedger.Clear()

        Try


            Dim response As String = Nothing
            RequestXML = Nothing
            Try
                ' Tally export envelope that asks for the Negative Ledgers report in XML format.
                ' ISMODIFY is set on the named report, and no period or company is included.
                RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Negative Ledgers</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=""Negative Ledgers"" ISMODIFY=""Yes"">" & "</REPORT>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                ' The request is kept in gReSecFld; the same value is copied to ALgReSecFld later
                ' for the activity log.
                gReSecFld = RequestXML
                response = Nothing
                response = Response_TallyRequest()
                Try
                    ' Every question mark is stripped from the reply before parsing. If the reply
                    ' is Nothing, Replace throws, the empty Catch ignores it, and the check
                    ' further down ends the run.
                    response = response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' With VB string comparison, Nothing and an empty string both match here, so an empty
            ' reply also ends the run after the progress bar is closed.
            If response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim stringReplace As String = response
                ' Removes encoded CR/LF pairs, lone CR or LF, and &quot; entities from the reply
                ' before it is parsed.
                Dim myRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim NewXmlString As String = myRegex.Replace(stringReplace, "")
                response = NewXmlString
            Catch ex As Exception

            End Try

            Try

                Dim alltgldtlsXmlDoc As New XmlDocument

                Try
                    ' If the reply is not well-formed XML, GetNewXMLFile is given the reply and
                    ' the document is then read from test_Db.XML under pfFolderPath instead. If
                    ' that load also fails, the Catch below rethrows.
                    alltgldtlsXmlDoc.Load(New StringReader(response))
                Catch ex As Exception
                    GetNewXMLFile(response)
                    alltgldtlsXmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' This is an absolute path, so the list holds the root element only when it is
                ' named ENVELOPE; any other root gives an empty list and no rows.
                Dim alltgldtlsXmlNdlst As XmlNodeList = alltgldtlsXmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim max_count As String = ""
                Dim count As String = ""
                Dim Cmpy_Name As String = ""
                For Each alltgldtlsXmlNd As XmlNode In alltgldtlsXmlNdlst
                    Dim k As Integer = 0
                    ' Names and amounts are siblings, not nested: the k-th DSPACCNAME is paired
                    ' with the k-th DSPACCINFO by position. For example, when k is 2 the inner
                    ' loop passes over infos 0 and 1 and reads info 2. Names beyond the number of
                    ' infos get no row.
                    Dim xmlNlst As XmlNodeList = alltgldtlsXmlNd.SelectNodes("DSPACCNAME")
                    For Each xmlNd As XmlNode In xmlNlst
                        ' Reset for every name, so a name without DSPDISPNAME gives a row with an
                        ' empty name rather than the previous ledger's name. Such a name is not
                        ' added to Ary_Exception_NegativeLedger.
                        Cmpy_Name = ""
                        Try
                            Cmpy_Name = xmlNd.SelectSingleNode("DSPDISPNAME").InnerText
                            Ary_Exception_NegativeLedger.Add(Cmpy_Name)
                        Catch ex As Exception

                        End Try
                        Dim i As Integer = 0
                        Dim xmlNlstInfo As XmlNodeList = alltgldtlsXmlNd.SelectNodes("DSPACCINFO")
                        For Each xmlNdInfo As XmlNode In xmlNlstInfo

                            If k = i Then

                                Dim DSPCLDRAMTA As String = Nothing
                                Dim DSPCLCRAMTA As String = Nothing
                                Try
                                    ' Closing debit amount. A missing node makes SelectSingleNode
                                    ' return Nothing, the InnerText call throws, and the value
                                    ' stays Nothing.
                                    DSPCLDRAMTA = xmlNdInfo.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    DSPCLCRAMTA = xmlNdInfo.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                GFName = "NegativeLedgers"

                                'Add Row
                                Try
                                    ' The row is added before its cells are filled. If an amount
                                    ' node is missing, its cell is left empty.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = Cmpy_Name
                                    ' Minus signs are stripped, so a value of -1500.00 shows as
                                    ' 1500.00 in both the debit and credit cells.
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = If(DSPCLDRAMTA, "").Replace("-", "")
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = If(DSPCLCRAMTA, "").Replace("-", "")
                                Catch ex As Exception

                                End Try

                            End If
                            i = i + 1
                        Next
                        k = k + 1
                    Next
                Next
            Catch ex As Exception
                ' Closes the progress bar and rethrows, so the outer Catch shows the message and
                ' nothing is written to Excel.
                EndProgressBar()
                Throw
            End Try
            GFName = "NegativeLedgers"
            Try
                ' A rerun skips the activity log. Otherwise the log fields are filled from the
                ' globals and the active workbook, with each lookup guarded so a missing workbook
                ' or sheet keeps the previous value, and TCAAT_AddTo_Table(1) runs after them.
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try
                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try
                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try

            If Dgv_Display.RowCount = 0 Then
                ' The second argument of Worksheets.Add is After, so the new sheet lands right
                ' after the current one and becomes the active sheet that the next lines rename.
                Dim newWorkSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, _
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim gFileName As String = GFName
                Try

                    Dim ActivateWorkSheetValue As String = ListOfSheetNames(gFileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ActivateWorkSheetValue
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' Returning here skips the column deletions, the formatting and the final
                    ' EndProgressBar below; those run for this branch only if a line in this block
                    ' throws.
                    Exit Sub
                Catch ex As Exception

                End Try

            Else

                Dim newWorkSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, _
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim gFileName As String = GFName

                Try
                    Dim ActivateWorkSheetValue As String = ListOfSheetNames(gFileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ActivateWorkSheetValue
                Catch ex As Exception

                End Try
                'Delimiters
                Try
                    Delimiters()
                Catch ex As Exception

                End Try


                ' Row 1 gets the grid's header texts, so the data starts in row 2.
                For j As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = Dgv_Display.Columns(j).HeaderText.ToString
                Next

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True

                ' Headers are left out of the copy because row 1 already holds them. The copied
                ' text is tab-separated by column and line-separated by row, which Excel splits
                ' into cells on Paste.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                Dgv_Display.SelectAll()

                '''' Get the text of the DataGridView selection.
                Dim str As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                '''' Put the text on the clipboard.
                Clipboard.SetText(str, TextDataFormat.UnicodeText)

                '''' Paste the DataGridView text into Excel.
                Globals.ThisAddIn.Application.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1).Select()
                ' The target range starts at A2 and ends at the column returned by ConvertToLetter
                ' and at row RowCount + 1; for 10 grid rows the last row is 11.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()

                ' The clipboard is emptied after the paste so the grid text does not stay on it.
                Clipboard.Clear()
                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                With Globals.ThisAddIn.Application.ActiveSheet
                    .UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it,
                    ' which keeps the header row in view while scrolling.
                    .Rows(2).Select()
                    .Application.ActiveWindow.FreezePanes = True
                    .cells(1, 1).select()
                    .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True
                    .columns.autofit
                End With

                Dim Counter As Object
                ' Each used column is checked after AutoFit; any column wider than 80 is capped at
                ' 80 and set to wrap, so long text wraps instead of widening the column.
                For Counter = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Counter + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, Counter + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Counter + 1).select()
                Next

            End If

            Try
                ' Columns are deleted right to left, F then E then D, so each deletion does not
                ' shift the letters of the ones still to go; columns A to C remain.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete
            Catch ex As Exception


            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete
            Catch ex As Exception


            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete
            Catch ex As Exception


            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' Columns B and C hold the debit and credit amounts pasted from grid cells 1 and
                ' 2, and both get Excel's built-in Comma style.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' With A1 selected, AutoFilter puts filter buttons on the header row of the
                ' current region.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' If the first five cells of row 2 are all empty, the sheet is treated as having
                ' no data. The whole grid range A1:XFD1048576 is cleared and only No Records Found
                ' is left.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception


            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Try
                ' Column A is left-aligned and columns B to E are right-aligned; the next block
                ' then centers the header row, overriding these settings for row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            ' Normal end of the run; DisplayAlerts and ScreenUpdating are both left off here.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
        Catch ex As Exception
            ' Any error that reaches this Catch, including the rethrown parse error, closes the
            ' progress bar, shows the message and turns screen updating back on.
            EndProgressBar()
            MessageBox.Show("Negative Ledger: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True

            EndProgressBar()
            Exit Sub
        End Try
    End Sub
End Class
