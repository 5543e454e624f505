' Sends a fixed XML export request for cash withdrawal and deposit data, parses the reply into a
' three-column grid, and writes that grid onto a new worksheet in the active Excel workbook. The
' one procedure runs in a fixed order: check the dates, request and clean the XML, fill
' Dgv_Display, record an activity-log entry, then paste and format the sheet. It shares
' module-level state with the rest of the form, chiefly GFName, RequestXML, gReSecFld and
' TCAAT_Rerun_Status. Screen updating and alerts are switched off at the start, and each exit path
' switches them back on.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Cashwithdraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for the report. Progress-bar, messaging and Excel state are handled inline, so
    ''' any new early exit must call EndProgressBar and restore ScreenUpdating and DisplayAlerts, as
    ''' the existing exits do.
    ''' </summary>
    Sub Cashwithdraw()

        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False


            Try
                ' Only the date parts are compared, so equal days with different times pass. A
                ' start after the end stops here, before the progress bar is started, which is why
                ' EndProgressBar is not called on this path.
                If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                    MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            Try
                ' GFName is used three ways: as the function name in the activity log, as the seed
                ' for the new tab name, and as the prefix of error messages.
                GFName = "Tally_CashWithdrawls"
                STartProgressBar()
                Dim ResponseXML As String = Nothing

                RequestXML = Nothing
                Try
                    '-----------------------------------------Tallystuff---------------------------
                    RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNetSA CashWithDrawDepositstoBank</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA CashWithDrawDepositstoBank"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ' gReSecFld keeps the request text so it can be copied into ALgReSecFld when
                    ' the activity log entry is written.
                    gReSecFld = RequestXML
                    ResponseXML = Nothing
                    ' RequestXML is assigned just before this call, and the call itself is given
                    ' no argument.
                    ResponseXML = Response_TallyRequest()
                    Try
                        ' Every "?" is stripped from the reply. A Nothing reply makes Replace
                        ' throw, the error is swallowed, and the reply stays Nothing for the check
                        ' below.
                        ResponseXML = ResponseXML.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Only failures that escape the inner Try blocks reach here, mainly from the
                    ' request call. They are reported as a connection error and end the run.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' In VB a string equals Nothing when it is Nothing or empty. Both cases end the
                ' run silently, with no message to the user.
                If ResponseXML = Nothing Then
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If


                Try
                    Dim MYList As String = ResponseXML
                    Dim CleanXMLStr As String
                    ' Encoded CR/LF pairs, lone CR or LF, and &quot; entities are removed outright
                    ' rather than replaced. For example, "A&#13;&#10;B" becomes "AB", and quoted
                    ' text loses its quote marks.
                    Dim strList As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    CleanXMLStr = strList.Replace(MYList, "")
                    ResponseXML = CleanXMLStr
                Catch ex As Exception
                End Try

                Try
                    Dim xmlDoc As New Xml.XmlDocument
                    Try
                        ' Parsing the string is tried first. If it fails, the reply is passed to
                        ' GetNewXMLFile and the document is loaded from a fixed path under
                        ' pfFolderPath. If that load also fails, the outer handler reports the
                        ' error.
                        xmlDoc.Load(New IO.StringReader(ResponseXML))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseXML)
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' Only ENVELOPE root elements are read. Within each one, the three element
                    ' names below are collected into separate lists in document order, and the
                    ' lists are matched by position.
                    Dim xmlNodeList_page As Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                    For Each xmlNode_page As Xml.XmlNode In xmlNodeList_page
                        ' These particulars entries decide how many grid rows are created, one row
                        ' per entry.
                        Dim xmlNodeList_Col1 = xmlNode_page.SelectNodes("TNETSACDBAUDITPARTICULARS")
                        Dim cRowData1 As String = Nothing
                        Dim DataInArray1 As ArrayList = New ArrayList
                        For Each xmlnode As Xml.XmlNode In xmlNodeList_Col1
                            Try
                                cRowData1 = xmlnode.InnerText
                                DataInArray1.Add(cRowData1)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim xmlNodeList_Col4 = xmlNode_page.SelectNodes("TNETSACDBAUDITTOTALAMT")
                        Dim cRowData4 As String = Nothing
                        Dim DataInArray4 As ArrayList = New ArrayList

                        For Each xmlnode As Xml.XmlNode In xmlNodeList_Col4
                            Try
                                cRowData4 = xmlnode.InnerText
                                DataInArray4.Add(cRowData4)
                            Catch ex As Exception
                            End Try
                        Next

                        Dim xmlNodeList_Col5 = xmlNode_page.SelectNodes("TNETSACDBAUDITTOTALVCH")
                        Dim cRowData5 As String = Nothing
                        Dim DataInArray5 As ArrayList = New ArrayList

                        For Each xmlnode As Xml.XmlNode In xmlNodeList_Col5
                            Try
                                cRowData5 = xmlnode.InnerText
                                DataInArray5.Add(cRowData5)
                            Catch ex As Exception
                            End Try
                        Next

                        ' Rows are counted from the first list only. If another list is shorter,
                        ' the index error is caught and that cell is left blank; extra entries in
                        ' a longer list are dropped. For example, with 3 particulars and 2
                        ' amounts, row 3 gets no amount.
                        For i As Integer = 0 To xmlNodeList_Col1.Count - 1
                            Dgv_Display.Rows.Add()

                            Try
                                ' RowCount - 1 points at the row just added, so each value lands
                                ' on the current iteration's row.
                                Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(0).Value = DataInArray1(i)
                            Catch ex As Exception
                            End Try

                            Try
                                Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(1).Value = DataInArray4(i)
                            Catch ex As Exception
                            End Try

                            Try
                                Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(2).Value = DataInArray5(i)
                            Catch ex As Exception
                            End Try

                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            ' GFName is set again so that the logging and the tab name below use this report's
            ' name.
            GFName = "Tally_CashWithdrawls"

            Try
                ' When a rerun is flagged "Yes", no activity-log entry is written. Otherwise the
                ' log globals are filled from the current request and the active workbook before
                ' TCAAT_AddTo_Table(1) is called. A failure in any single lookup leaves that field
                ' unchanged.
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
            ' With no grid rows, no sheet is created and the run ends with a message.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            Else
                ' Worksheets.Add with only the After argument places the new sheet right after the
                ' active one and makes it active. Every ActiveSheet reference below depends on
                ' that.
                Dim NewWorkbook = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim TabName = GFName
                Try
                    ' If the name lookup or the rename fails, the sheet keeps the default name
                    ' Excel gave it.
                    Dim TabNameGlobal As String = ListOfSheetNames(TabName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = TabNameGlobal
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim i As Integer
                ' Row 1 takes the grid's column header texts, so the pasted data starts at row 2.
                For i = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The grid is copied as tab-separated Unicode text without headers and pasted
                    ' into a block that starts at A2. The block is ColumnCount columns wide and
                    ' ends at row RowCount + 1; with 10 rows it ends at row 11. The user's
                    ' clipboard is overwritten and then cleared.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim sourceStr As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(sourceStr, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' releaseObject1 is called on the local worksheet reference once the paste is
                ' done. The formatting below reaches the sheet again through ActiveSheet.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before freezing keeps the header row fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' AutoFit is run again after the header alignment and bolding, so that widths
                ' reflect the final header formatting.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                'assign the maximum width 80
                Dim col As Object
                ' Any column that AutoFit made wider than 80 is capped at 80 and set to wrap, so
                ' long text grows downward instead of across.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
                Next
            End If

            Try
                ' Column A is left-aligned and columns B to E are right-aligned. Selecting a cell
                ' in row 2 and widening it to its whole column applies the setting to the full
                ' column.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                ' The numeric columns B and C use the workbook's Comma style. A failure on either
                ' column is ignored without affecting the other.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' The header row is centred again last, because the column-wide alignments above
                ' also changed row 1.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' If the first five cells of row 2 are all empty, the whole sheet is cleared and a
                ' single "No Records Found" note is left in A1.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
            Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' The final pair of assignments leaves both alerts and screen updating switched on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            EndProgressBar()

        Catch ex As Exception
            ' Any failure outside the inner handlers is reported here, and the Excel flags are
            ' restored before the procedure returns.
            EndProgressBar()
            MessageBox.Show(GFName & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try

    End Sub

End Class
