' Builds an XML export request for a statistics report, fetches the response through
' Response_TallyRequest, and turns the returned statistics into up to three new Excel worksheets,
' one for each ticked option. The response text is cleaned, each STATNAME is wrapped in a STAT
' element, and the text is parsed. The n-th STATNAME is paired with the n-th STATVALUE to fill one
' of three grids. Each grid is pasted onto a new sheet through the clipboard. Rows whose second
' column is blank are then deleted, and this deletion is what makes the zero-only, non-zero-only
' and all-rows options differ. Shared state includes RequestXML, gReSecFld, GFName and a
' fixed-path XML file under pfFolderPath, which is deleted before the form closes.
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for the export. It reads the form's radio buttons, date pickers and three
    ''' checkboxes, and writes to DataGridView controls and the clipboard. It must therefore run on
    ''' the thread that owns the form.
    ''' </summary>
    Sub Statistcis_Without_MonthlyReport()
        ' Screen updates and Excel alerts stay off for the whole run, so sheet creation, deletion
        ' and replacement happen without redraws or confirmation prompts. Each exit path below
        ' turns ScreenUpdating back on before returning.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' At least one option is required. With none ticked, no request is sent and the workbook
        ' is left untouched.
        If Chk_Equal.Checked = False And Chk_Greater.Checked = False And Chk_All.Checked = False Then
            MessageBox.Show("Please select at least one option to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End If
        ' The outer Try catches anything the inner handlers let through. Both its Catch and the
        ' lines after End Try close the form and restore the Excel settings.
        Try
            ' Each exit below this point calls EndProgressBar before leaving, so the bar started
            ' here does not stay on screen.
            STartProgressBar()
            Dim ExportData As String = Nothing
            ' RequestXML is a member, not a local, and Response_TallyRequest takes no arguments.
            ' The request text must therefore be in place before that call. If neither radio
            ' button is checked, RequestXML stays Nothing.
            RequestXML = Nothing
            Try
                ' The gateway request carries only the export format and report name. Unlike the
                ' custom request, it passes no date range.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE>" &
                              "<HEADER>" &
                                "<VERSION>1</VERSION>" &
                                "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                "<TYPE>Data</TYPE>" &
                                "<ID>Statistics</ID>" &
                              "</HEADER>" &
                              "<BODY>" &
                                "<DESC>" &
                                 "<STATICVARIABLES>" &
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                 "</STATICVARIABLES>" &
                                    "<TDL>" &
                                        "<TDLMESSAGE>" &
                                            "<REPORT NAME=""Statistics"" ISMODIFY=""Yes""></REPORT>" &
                                        "</TDLMESSAGE>" &
                                    "</TDL>" &
                               "</DESC>" &
                              "</BODY>" &
                            "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' The custom request adds the two picker dates as SVFROMDATE and SVTODATE.
                    ' They are written in day/month/year order with no zero padding, so day 5 of
                    ' month 3 becomes "5/3/" followed by the year. The report name and ISMODIFY
                    ' flag are identical to the gateway request.
                    RequestXML = "<ENVELOPE>" &
                              "<HEADER>" &
                                "<VERSION>1</VERSION>" &
                                "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                "<TYPE>Data</TYPE>" &
                                "<ID>Statistics</ID>" &
                              "</HEADER>" &
                              "<BODY>" &
                                "<DESC>" &
                                 "<STATICVARIABLES>" &
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                    "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE>" &
                                     "<SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE>" &
                                 "</STATICVARIABLES>" &
                                    "<TDL>" &
                                        "<TDLMESSAGE>" &
                                            "<REPORT NAME=""Statistics"" ISMODIFY=""Yes""></REPORT>" &
                                        "</TDLMESSAGE>" &
                                    "</TDL>" &
                               "</DESC>" &
                              "</BODY>" &
                            "</ENVELOPE>"
                End If
                Try
                    ' gReSecFld keeps the request text. Each option branch below copies it into
                    ' ALgReSecFld for the activity log.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                ExportData = Nothing
                ' Any exception from fetching the response is caught by the Catch at the end of
                ' this block. That handler ends the progress bar, restores screen updating,
                ' reports the message and leaves the method.
                ExportData = Response_TallyRequest()
                Try
                    ' Every question mark is stripped from the raw response. If the response is
                    ' Nothing, Replace throws and the error is ignored, leaving ExportData Nothing
                    ' for the empty check further down.
                    ExportData = ExportData.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only ScreenUpdating is restored on this path. The message shows the text of the
                ' exception raised while building the request or fetching the response.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Try
                Dim str As String = ExportData
                ' A STAT opening tag is placed in front of each STATNAME opening tag. The next
                ' step closes STAT after each STATNAME closing tag. For example,
                ' <STATNAME>Sales</STATNAME><STATVALUE>…</STATVALUE> becomes
                ' <STAT><STATNAME>Sales</STATNAME></STAT><STATVALUE>…</STATVALUE>. This gives the
                ' parsing loops one STAT node per name to iterate.
                Dim regex As System.Text.RegularExpressions.Regex = New Regex("<STATNAME>", RegexOptions.Compiled)
                Dim newstr As String = regex.Replace(str, "<STAT><STATNAME>")
                ExportData = newstr
            Catch ex As Exception

            End Try

            Try
                Dim str As String = ExportData
                ' This substitution pairs with the previous one. If only one of the two were
                ' applied, the tags would be unbalanced and the direct Load further down would
                ' fail, sending parsing to the file fallback.
                Dim regex As System.Text.RegularExpressions.Regex = New Regex("</STATNAME>", RegexOptions.Compiled)
                Dim newstr As String = regex.Replace(str, "</STATNAME></STAT>")
                ExportData = newstr
            Catch ex As Exception

            End Try

            ' VB string equality treats Nothing and the empty string as equal. A missing response
            ' and an empty one therefore both end the run here with a message.
            If ExportData = Nothing Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim str As String = ExportData
                ' Encoded carriage returns, line feeds and quotes are deleted outright, not turned
                ' into spaces. The combined CR LF pair is listed first in the alternation, so it
                ' is removed as one match before the single forms are tried.
                Dim regex As System.Text.RegularExpressions.Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim newstr As String = regex.Replace(str, "")
                ExportData = newstr
            Catch ex As Exception

            End Try
            ' Equal option: fills DGV_Display, and then a new sheet, with only the statistics
            ' whose STATDIRECT value is zero.
            If Chk_Equal.Checked = True Then
                Try
                    ' Character code 5 is not allowed in XML 1.0 text, so it becomes a space
                    ' before parsing. ExportData is shared by all three branches, and each branch
                    ' repeats this replacement on it.
                    ExportData = ExportData.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim XMLData As New XmlDocument()
                    Try
                        ' Parsing first tries the cleaned string directly. If Load throws,
                        ' GetNewXMLFile is called with the same text and the XML file at the fixed
                        ' path under pfFolderPath is loaded instead. An error from that second
                        ' Load reaches the Catch of this block, which reports it and leaves the
                        ' method.
                        XMLData.Load(New StringReader(ExportData))
                    Catch
                        GetNewXMLFile(ExportData)
                        XMLData.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    Dim xmlnode As XmlNodeList
                    ' An absolute /ENVELOPE path returns the root element itself when it is named
                    ' ENVELOPE, so this outer loop runs once. With any other root name it runs
                    ' zero times and the grid stays empty.
                    xmlnode = XMLData.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim ActualStatFuncName As String = ""
                    For Each xn As XmlNode In xmlnode
                        Dim statnamei As Integer = 0
                        ' statnamei counts STAT nodes in document order. It is the position used
                        ' to pick the matching STATVALUE.
                        Dim statvalueList As XmlNodeList = xn.SelectNodes("STAT")
                        For Each xn1 As XmlNode In statvalueList
                            Try
                                ' If a STAT has no STATNAME child, the error is swallowed.
                                ' ActualStatFuncName is declared outside the loop, so it keeps the
                                ' previous name and the row is labelled with the preceding
                                ' statistic.
                                ActualStatFuncName = xn1.SelectSingleNode("STATNAME").InnerText
                            Catch ex As Exception

                            End Try
                            Dim Statdivalue As Integer = 0
                            Try
                                ' Every STATVALUE sibling under ENVELOPE is scanned for each STAT,
                                ' and only the one at the same position is used. With statnamei =
                                ' 2, the loop skips values 0 and 1, uses the third STATVALUE and
                                ' passes over the rest. Names and values are paired purely by
                                ' order.
                                Dim statvalueList1 As XmlNodeList = xn.SelectNodes("STATVALUE")
                                For Each xn2 As XmlNode In statvalueList1
                                    ' The empty Then branch skips every value whose position
                                    ' differs from the current STAT's position.
                                    If statnamei <> Statdivalue Then
                                    Else
                                        Dim StatDirect As String = Nothing
                                        Dim STatCan As String = Nothing
                                        Try
                                            ' A missing STATDIRECT or STATCANCELLED child leaves
                                            ' the variable Nothing instead of stopping the row.
                                            StatDirect = xn2.SelectSingleNode("STATDIRECT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            STatCan = xn2.SelectSingleNode("STATCANCELLED").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows.Add()
                                            ' Column 0 takes the name, column 1 the direct value
                                            ' filtered by option, and column 2 the cancelled
                                            ' value. Column 2 becomes sheet column C, which is
                                            ' deleted after pasting.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ActualStatFuncName
                                            If Chk_Equal.Checked = True Then
                                                ' In Equal mode, column 1 keeps the value only when
                                                ' it compares equal to 0 and is left blank
                                                ' otherwise. Blank rows are deleted from the sheet
                                                ' later, so only zero-valued statistics remain. A
                                                ' STATDIRECT text that cannot convert to a number
                                                ' throws here. The Catch then leaves the row with
                                                ' only its name, and that row is also removed later
                                                ' as blank.
                                                If StatDirect = 0 Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = StatDirect
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                                End If
                                            End If
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = STatCan
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    ' Statdivalue advances for every STATVALUE, matched or not, so
                                    ' it always equals the position of the value being examined.
                                    Statdivalue += 1
                                Next
                            Catch ex As Exception

                            End Try
                            statnamei += 1
                        Next
                    Next
                Catch ex As Exception
                    ' A parse failure or other error while filling the grid ends the whole run
                    ' here, including any options not yet processed.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                ' GFName encodes both source and option; the Equal option uses Sts_Active_0_ or
                ' Sts_Custom_0_. It becomes the activity-log function name and is passed to
                ' ListOfSheetNames to name the new sheet. If neither radio button is checked, it
                ' keeps whatever value it held before.
                If Rb_TallyGateway.Checked = True Then
                    GFName = "Sts_Active_0_"
                ElseIf Rb_Custom.Checked = True Then
                    GFName = "Sts_Custom_0_"
                End If
                Try
                    ' When TCAAT_Rerun_Status is "Yes", the activity-log step is skipped entirely.
                    ' Otherwise the log fields are filled before the new sheet is added. The
                    ' workbook and sheet names recorded are therefore those active before this
                    ' option's sheet exists.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch
                        End Try
                        ' ALgReActualFuncName receives the option-specific name. ALgReFirstFld and
                        ' ALgReSecFld receive gReFirstFld and the request XML stored earlier.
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
                        ALgReintFld = "All"
                        ' All the ALgRe and ActivityLog fields above are set before this call,
                        ' which receives only the constant 1.
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try
                ' An empty Equal grid creates no sheet. If Greater or All is also ticked, control
                ' jumps to Equal_Done so those branches still run; otherwise the run ends here.
                If DGV_Display.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    If Chk_Greater.Checked = True Or Chk_All.Checked = True Then GoTo Equal_Done
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If
                ' Passing Missing for Before and the active sheet for After inserts the new sheet
                ' directly after the current one. Excel makes the new sheet active, so every
                ' following ActiveSheet reference targets it.
                Dim Newbook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim S_Has_FunctionName As String = GFName
                Try
                    Dim NewSheetName As String = ListOfSheetNames(S_Has_FunctionName)
                    ' The sheet is named Vch_ followed by whatever ListOfSheetNames returns for
                    ' GFName. If renaming fails, the sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & NewSheetName
                Catch ex As Exception

                End Try
                Try
                    ' Delimiters runs on the freshly created sheet before any data is written, and
                    ' its failures are ignored.
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 receives the grid's header texts, one per grid column, starting at column
                ' A.
                For i As Integer = 0 To DGV_Display.Columns.Count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missingType As Object = Missing.Value
                Dim oworksheet As Object = xlWorkSheet

                'set header prop
                oworksheet.Range("A1", missingType).EntireRow.Font.Bold = True

                ' The grid is copied without headers as Unicode tab-separated text and pasted in
                ' one operation starting at A2, below the headers. The target range spans
                ' ColumnCount columns and ends at row RowCount + 1, so 10 grid rows end at row 11.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim DT_FullStr As String = CStr(dataObj.GetData((DataFormats.UnicodeText)))
                Clipboard.SetText(DT_FullStr, TextDataFormat.UnicodeText)

                oworksheet.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, missingType).Select()
                oworksheet.Paste()
                ' The clipboard is cleared after pasting, so anything the user had copied before
                ' the run is gone.
                Clipboard.Clear()
                oworksheet = Nothing
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Each used column is checked after autofit. Any column wider than 80 is capped at
                ' 80 with text wrapping turned on, so long text wraps instead of stretching the
                ' sheet.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' In Excel's Replace, the tilde escapes the wildcard. This finds a literal space,
                ' question mark, space inside column A values and replaces it with a hyphen.
                ' Alerts are off, so no message appears when nothing matches.
                Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ",
                                             Replacement:="-",
                                             LookAt:=Excel.XlLookAt.xlPart,
                                             SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                             MatchCase:=False,
                                             SearchFormat:=False,
                                             ReplaceFormat:=False)
                Globals.ThisAddIn.Application.DisplayAlerts = True

                Try
                    ' Deleting column C drops the cancelled values and leaves the name and direct
                    ' value. The blank test that follows therefore still reads the direct value in
                    ' column B.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                Catch ex As Exception

                End Try
                Try
                    ' The option filter takes effect here: every row with a blank cell in column B
                    ' is removed. SpecialCells throws when no blank cell exists, and the Catch
                    ' ignores that.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select() 'Cell A2
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    ' Column A was just left-aligned; columns B through G are right-aligned here.
                    ' The header row is re-centred in the block after this one.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' Selection.AutoFilter toggles the filter, so calling it when one is
                        ' already on switches it off. The shared step after the branches guards
                        ' against this with AutoFilterMode.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Both harmonising calls run after the data is in place, and their errors
                        ' are ignored. Because they share one Try, a failure in HormoniseColName
                        ' skips HormoniseWorksheetName.
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    FreezeHeaderRow() 'Freeze header
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                EndProgressBar()


            End If
Equal_Done:
            ' Greater option: the same pipeline fills DGV_Display1, but column 1 is blanked when
            ' STATDIRECT equals 0 and kept otherwise. After the blank-row deletion, only non-zero
            ' statistics remain.
            If Chk_Greater.Checked = True Then
                Try
                    ExportData = ExportData.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    ' Each branch builds its own XmlDocument from the shared ExportData text, so
                    ' the options never share parsed nodes.
                    Dim XMLData As New XmlDocument()
                    Try
                        XMLData.Load(New StringReader(ExportData))
                    Catch
                        GetNewXMLFile(ExportData)
                        XMLData.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    Dim xmlnode As XmlNodeList
                    xmlnode = XMLData.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim ActualStatFuncName As String = ""
                    For Each xn As XmlNode In xmlnode
                        Dim statnamei As Integer = 0
                        Dim statvalueList As XmlNodeList = xn.SelectNodes("STAT")
                        For Each xn1 As XmlNode In statvalueList
                            Try
                                ActualStatFuncName = xn1.SelectSingleNode("STATNAME").InnerText
                            Catch ex As Exception

                            End Try
                            Dim Statdivalue As Integer = 0
                            Try
                                Dim statvalueList1 As XmlNodeList = xn.SelectNodes("STATVALUE")
                                For Each xn2 As XmlNode In statvalueList1
                                    If statnamei <> Statdivalue Then
                                    Else
                                        Dim StatDirect As String = Nothing
                                        Dim STatCan As String = Nothing
                                        Try
                                            StatDirect = xn2.SelectSingleNode("STATDIRECT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            STatCan = xn2.SelectSingleNode("STATCANCELLED").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display1.Rows.Add()
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = ActualStatFuncName
                                            If Chk_Greater.Checked = True Then
                                                ' This is the inverse of the Equal test: zero values
                                                ' become blank and are deleted from the sheet later.
                                                If StatDirect = 0 Then
                                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = ""
                                                Else
                                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = StatDirect
                                                End If
                                            End If

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = STatCan
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    Statdivalue += 1
                                Next
                            Catch ex As Exception

                            End Try
                            statnamei += 1
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                ' The Gr0 tag keeps this sheet name and log entry distinct from the Equal ones.
                If Rb_TallyGateway.Checked = True Then
                    GFName = "Sts_Active_Gr0_"
                ElseIf Rb_Custom.Checked = True Then
                    GFName = "Sts_Custom_Gr0_"
                End If
                Try
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch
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
                        ALgReintFld = "All"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try
                ' Unlike the Equal branch, an empty grid here ends the whole run. The All option
                ' is therefore not processed after an empty Greater result.
                If DGV_Display1.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
                ' The new sheet goes after the active sheet, which is the Equal sheet when one was
                ' just created. The sheets therefore appear in option order.
                Dim Newbook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim S_Has_FunctionName As String = GFName
                Try
                    Dim NewSheetName As String = ListOfSheetNames(S_Has_FunctionName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & NewSheetName
                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                For i As Integer = 0 To DGV_Display1.Columns.Count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display1.Columns(i).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missingType As Object = Missing.Value
                Dim oworksheet As Object = xlWorkSheet

                'set header prop
                oworksheet.Range("A1", missingType).EntireRow.Font.Bold = True

                DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display1.SelectAll()
                Dim dataObj As DataObject = DGV_Display1.GetClipboardContent()
                Dim DT_FullStr As String = CStr(dataObj.GetData((DataFormats.UnicodeText)))
                Clipboard.SetText(DT_FullStr, TextDataFormat.UnicodeText)

                ' Uses the same paste-range rule as the Equal sheet, sized from DGV_Display1's
                ' rows and columns.
                oworksheet.Range("A2:" & ConvertToLetter(DGV_Display1.ColumnCount) & DGV_Display1.RowCount + 1, missingType).Select()
                oworksheet.Paste()
                Clipboard.Clear()
                oworksheet = Nothing
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ",
                                             Replacement:="-",
                                             LookAt:=Excel.XlLookAt.xlPart,
                                             SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                             MatchCase:=False,
                                             SearchFormat:=False,
                                             ReplaceFormat:=False)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                Catch ex As Exception

                End Try
                Try
                    ' Removes the rows whose zero values were blanked above.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select() 'Cell A2
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    FreezeHeaderRow() 'Freeze header
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                EndProgressBar()
            End If
            ' All option: column 1 always receives STATDIRECT. The blank-row deletion therefore
            ' removes only statistics that had no STATDIRECT element, since those values stay
            ' Nothing and paste as empty cells.
            If Chk_All.Checked = True Then
                Try
                    ExportData = ExportData.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim XMLData As New XmlDocument()
                    Try
                        XMLData.Load(New StringReader(ExportData))
                    Catch
                        GetNewXMLFile(ExportData)
                        XMLData.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    Dim xmlnode As XmlNodeList
                    xmlnode = XMLData.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim ActualStatFuncName As String = ""
                    For Each xn As XmlNode In xmlnode
                        Dim statnamei As Integer = 0
                        Dim statvalueList As XmlNodeList = xn.SelectNodes("STAT")
                        For Each xn1 As XmlNode In statvalueList
                            Try
                                ActualStatFuncName = xn1.SelectSingleNode("STATNAME").InnerText
                            Catch ex As Exception

                            End Try
                            Dim Statdivalue As Integer = 0
                            Try
                                Dim statvalueList1 As XmlNodeList = xn.SelectNodes("STATVALUE")
                                For Each xn2 As XmlNode In statvalueList1
                                    If statnamei <> Statdivalue Then
                                    Else
                                        Dim StatDirect As String = Nothing
                                        Dim STatCan As String = Nothing
                                        Try
                                            StatDirect = xn2.SelectSingleNode("STATDIRECT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            STatCan = xn2.SelectSingleNode("STATCANCELLED").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display2.Rows.Add()
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = ActualStatFuncName
                                            If Chk_All.Checked = True Then

                                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = StatDirect

                                            End If

                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = STatCan
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    Statdivalue += 1
                                Next
                            Catch ex As Exception

                            End Try
                            statnamei += 1
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                If Rb_TallyGateway.Checked = True Then
                    ' Names for the All option end in All with no trailing underscore, unlike the
                    ' two zero-based names.
                    GFName = "Sts_Active_All"
                ElseIf Rb_Custom.Checked = True Then
                    GFName = "Sts_Custom_All"
                End If
                Try
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch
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
                        ALgReintFld = "All"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try
                ' An empty All grid creates no sheet and ends the run here.
                If DGV_Display2.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
                ' The All sheet is inserted after the active sheet, normally the one created by
                ' the previous ticked option.
                Dim Newbook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim S_Has_FunctionName As String = GFName
                Try
                    Dim NewSheetName As String = ListOfSheetNames(S_Has_FunctionName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & NewSheetName
                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                For i As Integer = 0 To DGV_Display2.Columns.Count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display2.Columns(i).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missingType As Object = Missing.Value
                Dim oworksheet As Object = xlWorkSheet

                'set header prop
                oworksheet.Range("A1", missingType).EntireRow.Font.Bold = True

                DGV_Display2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display2.SelectAll()
                Dim dataObj As DataObject = DGV_Display2.GetClipboardContent()
                Dim DT_FullStr As String = CStr(dataObj.GetData((DataFormats.UnicodeText)))
                Clipboard.SetText(DT_FullStr, TextDataFormat.UnicodeText)

                oworksheet.Range("A2:" & ConvertToLetter(DGV_Display2.ColumnCount) & DGV_Display2.RowCount + 1, missingType).Select()
                oworksheet.Paste()
                Clipboard.Clear()
                oworksheet = Nothing
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ",
                                             Replacement:="-",
                                             LookAt:=Excel.XlLookAt.xlPart,
                                             SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                             MatchCase:=False,
                                             SearchFormat:=False,
                                             ReplaceFormat:=False)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete()
                Catch ex As Exception

                End Try
                Try
                    ' On the All sheet, this deletes rows only where STATDIRECT was absent.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select() 'Cell A2
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ' This branch applies no AutoFilter of its own. Its sheet gets the filter from
                    ' the shared step after the branches.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                EndProgressBar()
            End If
            ' The fixed-path XML file used by the parse fallback is deleted once all options have
            ' run. A failure to delete it is ignored.
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' This shared finishing step works on whichever sheet is active, normally the last one
            ' created. AutoFilter is applied only when the sheet has none yet, because the Equal
            ' and Greater branches already switched it on for their sheets and a second call would
            ' switch it off.
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                If Not Globals.ThisAddIn.Application.ActiveSheet.AutoFilterMode Then Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            FreezeHeaderRow() 'Freeze header
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

            ' Any unexpected error reaches this handler. It ends the progress bar, reports the
            ' message and restores both Excel settings; the code after End Try then closes the
            ' form.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        ' Reached after both the normal path and the outer Catch, so the form closes and both
        ' Excel settings are restored either way. The early Exit Sub paths above do not reach this
        ' point.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

End Class
