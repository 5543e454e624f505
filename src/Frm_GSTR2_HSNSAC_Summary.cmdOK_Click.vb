' Handles the OK button of this form: it validates the chosen period, builds an XML export request
' for the "GST HSNSAC Summary" report and reads the response text from Response_TallyRequest. The
' response is cleaned and parsed into an XmlDocument. Twelve child element types of ENVELOPE are
' gathered into parallel lists, and the i-th entries of those lists fill row i of DGV_Display. The
' grid is then pasted through the clipboard into a new worksheet placed after the active one,
' formatted, filtered and logged through module-level fields such as RequestXML, gReSecFld, GFName
' and the ActivityLog variables. Excel screen updating and alerts are switched off at the start
' and switched back on at each exit point.
Imports System.IO.File
Imports Newtonsoft.Json
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_GSTR2_HSNSAC_Summary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drives Excel through Globals.ThisAddIn.Application from start to finish. The early returns
    ''' (bad dates, request error, empty response, parse error) leave before Me.Close, so the form
    ''' stays open for another try. Normal completion and the outer catch both reach Me.Close.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Both flags are turned off before any work, so sheet creation and the paste are not
        ' redrawn and Excel prompts are suppressed. Every Exit Sub below restores them first, and
        ' the same pair is restored again at the very end.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()
            ' Only the date parts are compared, so equal start and end dates pass. A start later
            ' than the end by even one day shows the message, stops the progress bar and returns
            ' with the form still open.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Dim strPath As String
            Dim sJSONWithEscapeChar As String

            Dim XmlDoc As Xml.XmlDocument
            strPath = Nothing
            RequestXML = Nothing
            Try
                ' The gateway request carries no SVFROMDATE or SVTODATE, so for that option the
                ' date pickers are only validated and never sent. If neither radio button is
                ' checked, RequestXML stays Nothing when the request is made.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST HSNSAC Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST HSNSAC Summary"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are concatenated as Day/Month/Year without zero padding, so day 5 of
                    ' month 4 becomes "5/4/" followed by the year. The doubled quotes emit literal
                    ' quote characters around each date inside the SET lines.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST HSNSAC Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST HSNSAC Summary"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                Try
                    ' The request text is kept in gReSecFld so that it can be copied into
                    ' ALgReSecFld for the activity log entry written after the grid is filled.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                strPath = Nothing
                ' Whatever this returns is treated as the XML response text for the rest of the
                ' method. An exception anywhere in this block, outside the individually guarded
                ' calls, is reported as a connection error and the method returns.
                strPath = Response_TallyRequest()
                Try
                    ' Every "?" character is removed from the response. When the response is
                    ' Nothing the call throws and the exception is swallowed, so strPath stays
                    ' Nothing for the check below.
                    strPath = strPath.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' VB string equality treats Nothing and "" as equal. A missing response and an empty
            ' one both end the run here without any message, and the form stays open.
            If strPath = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            Else
                Try
                    sJSONWithEscapeChar = strPath
                    ' The encoded line breaks and &quot; entities are removed from the raw text
                    ' before parsing, so they never reach InnerText. Quote characters inside
                    ' values are lost as a result.
                    Dim Lineremover As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim xmlresult As String = Lineremover.Replace(sJSONWithEscapeChar, "")
                    strPath = xmlresult
                Catch ex As Exception

                End Try
                ' A failure anywhere from parsing through filling the grid shows the exception
                ' message, restores Excel and returns. That happens before any worksheet is
                ' created or the log is written.
                Try
                    XmlDoc = New Xml.XmlDocument
                    Try
                        ' If the in-memory parse fails, the document is read from the file at the
                        ' path below after GetNewXMLFile(strPath). If that write or load also
                        ' fails, the outer catch shows the message and ends the run.
                        XmlDoc.Load(New StringReader(strPath))
                    Catch ex As Exception
                        GetNewXMLFile(strPath)
                        XmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The absolute path "/ENVELOPE" matches only the root element, so the loop
                    ' body runs once. Every SelectNodes below takes direct children of ENVELOPE
                    ' only, so the report values must sit flat under the root; nested copies are
                    ' not picked up.
                    Dim Itemnode As XmlNodeList = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                    For Each oNode As XmlNode In Itemnode
                        ' Each of the twelve element names below is gathered into its own
                        ' ArrayList in document order. The n-th HSNSAC value, the n-th particulars
                        ' value and so on are treated as belonging to the same record.
                        Dim sClType As XmlNodeList = oNode.SelectNodes("GSTTRGLHSNSAC")
                        Dim sCLvalue As String = Nothing
                        Dim srno As New ArrayList
                        For Each NodeObject As XmlNode In sClType
                            Try
                                sCLvalue = NodeObject.InnerText
                                srno.Add(sCLvalue)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue1 As XmlNodeList = oNode.SelectNodes("GSTTRGLVCHPARTICULARS")
                        Dim sCLvalue1 As String = Nothing
                        Dim salesname As New ArrayList

                        For Each NodeObject1 As XmlNode In sClClvalue1
                            Try
                                sCLvalue1 = NodeObject1.InnerText
                                salesname.Add(sCLvalue1)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue2 As XmlNodeList = oNode.SelectNodes("GSTTRGLTYPEOFSUPPLY")
                        Dim sCLvalue3 As String = Nothing
                        Dim cityname As New ArrayList

                        For Each NodeObject2 As XmlNode In sClClvalue2
                            Try
                                sCLvalue3 = NodeObject2.InnerText
                                cityname.Add(sCLvalue3)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue3 As XmlNodeList = oNode.SelectNodes("GSTTRGLBASEUOM")
                        Dim sCLvalue4 As String = Nothing
                        Dim gstinnum As New ArrayList

                        For Each NodeObject3 As XmlNode In sClClvalue3
                            Try
                                sCLvalue4 = NodeObject3.InnerText
                                gstinnum.Add(sCLvalue4)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue4 As XmlNodeList = oNode.SelectNodes("GSTTRGLQUANTITY")
                        Dim sCLvalue5 As String = Nothing
                        Dim saleoutstandaccounts As New ArrayList

                        For Each NodeObject4 As XmlNode In sClClvalue4
                            Try
                                sCLvalue5 = NodeObject4.InnerText
                                saleoutstandaccounts.Add(sCLvalue5)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue5 As XmlNodeList = oNode.SelectNodes("GSTTRGLVCHTOTALINVAMT")
                        Dim sCLvalue6 As String = Nothing
                        Dim Credittotal As New ArrayList

                        For Each NodeObject5 As XmlNode In sClClvalue5
                            Try
                                sCLvalue6 = NodeObject5.InnerText
                                Try
                                    ' Replace removes every hyphen, not only a leading sign, so
                                    ' "-1500.00" becomes "1500.00". This applies to the seven
                                    ' amount lists; the HSNSAC, particulars, supply type, unit and
                                    ' quantity values keep their text unchanged.
                                    sCLvalue6 = sCLvalue6.Replace("-", "")
                                Catch ex As Exception

                                End Try
                                Credittotal.Add(sCLvalue6)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue6 As XmlNodeList = oNode.SelectNodes("GSTTRGLVCHASSESSABLEVALUE")
                        Dim sCLvalue7 As String = Nothing
                        Dim Debittotal As New ArrayList

                        For Each NodeObject6 As XmlNode In sClClvalue6
                            Try
                                sCLvalue7 = NodeObject6.InnerText
                                Try
                                    sCLvalue7 = sCLvalue7.Replace("-", "")
                                Catch ex As Exception

                                End Try
                                Debittotal.Add(sCLvalue7)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue7 As XmlNodeList = oNode.SelectNodes("GSTTRGLVCHIGSTAMT")
                        Dim sCLvalue8 As String = Nothing
                        Dim lastpaid As New ArrayList

                        For Each NodeObject7 As XmlNode In sClClvalue7
                            Try
                                sCLvalue8 = NodeObject7.InnerText
                                Try
                                    sCLvalue8 = sCLvalue8.Replace("-", "")
                                Catch ex As Exception

                                End Try
                                lastpaid.Add(sCLvalue8)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue8 As XmlNodeList = oNode.SelectNodes("GSTTRGLVCHCGSTAMT")
                        Dim sCLvalue9 As String = Nothing
                        Dim balanceacc As New ArrayList

                        For Each NodeObject8 As XmlNode In sClClvalue8
                            Try
                                sCLvalue9 = NodeObject8.InnerText
                                Try
                                    sCLvalue9 = sCLvalue9.Replace("-", "")
                                Catch ex As Exception

                                End Try
                                balanceacc.Add(sCLvalue9)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue9 As XmlNodeList = oNode.SelectNodes("GSTTRGLVCHSGSTAMT")
                        Dim sCLvalue10 As String = Nothing
                        Dim balancetype As New ArrayList

                        For Each NodeObject9 As XmlNode In sClClvalue9
                            Try
                                sCLvalue10 = NodeObject9.InnerText
                                Try
                                    sCLvalue10 = sCLvalue10.Replace("-", "")
                                Catch ex As Exception

                                End Try
                                balancetype.Add(sCLvalue10)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue10 As XmlNodeList = oNode.SelectNodes("GSTTRGLVCHCESSAMT")
                        Dim sCLvalue11 As String = Nothing
                        Dim balanceamount As New ArrayList

                        For Each NodeObject10 As XmlNode In sClClvalue10
                            Try
                                sCLvalue11 = NodeObject10.InnerText
                                Try
                                    sCLvalue11 = sCLvalue11.Replace("-", "")
                                Catch ex As Exception

                                End Try
                                balanceamount.Add(sCLvalue11)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim sClClvalue11 As XmlNodeList = oNode.SelectNodes("GSTTRGLVCHTOTALTAXAMT")
                        Dim sCLvalue12 As String = Nothing
                        Dim code As New ArrayList

                        For Each NodeObject11 As XmlNode In sClClvalue11
                            Try
                                sCLvalue12 = NodeObject11.InnerText
                                Try
                                    sCLvalue12 = sCLvalue12.Replace("-", "")
                                Catch ex As Exception

                                End Try
                                code.Add(sCLvalue12)
                            Catch ex As Exception

                            End Try
                        Next


                        'loop for adding the alone columns by using loop varible
                        For iLoopCntr As Integer = 0 To sClType.Count - 1 Step 1
                            DGV_Display.Rows.Add()

                            Try
                                ' Cells 0 to 11 take the lists in the order they were collected.
                                ' Reordering either the collection blocks or the grid columns
                                ' changes which value appears under which header. The same column
                                ' order is assumed by the A:D, E:L and F:L formatting further
                                ' down.
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = srno(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = salesname(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = cityname(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = gstinnum(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = saleoutstandaccounts(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Credittotal(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Debittotal(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = lastpaid(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = balanceacc(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = balancetype(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = balanceamount(iLoopCntr)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = code(iLoopCntr)
                            Catch ex As Exception

                            End Try
                        Next
                    Next
                    ' GFName is set only after the grid loads without error. It is both the
                    ' function name copied into the log and the base passed to ListOfSheetNames
                    ' for the new worksheet's name.
                    GFName = "GSTR2_HSNSAC_Summary"
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                ' The logging steps sit in one swallowing Try, so a failure to read the workbook
                ' or sheet name, or inside TCAAT_AddTo_Table, never stops the export.
                ' gReReRunStatus, the ALgRe fields and the ActivityLog fields are all assigned
                ' before TCAAT_AddTo_Table(1) runs.
                Try
                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    gReReRunStatus = False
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
                Catch ex As Exception

                End Try
                Dim wsname As String = Nothing
                ' With no grid rows a sheet is still added and named, but nothing is written to
                ' it. The row 2 check further down then leaves only "No Records Found" on it.
                If DGV_Display.RowCount = 0 Then
                    ' The second positional argument of Worksheets.Add is After. The new sheet is
                    ' inserted right after the currently active sheet and becomes the active sheet
                    ' that every later ActiveSheet call refers to.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                                     Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    wsname = GFName
                    Try
                        ' Excel refuses to rename a sheet to a name already in the workbook. In
                        ' that case the rename is retried with Now.Millisecond appended, for
                        ' example the base name followed by "437". The retry has no catch of its
                        ' own, so a second failure goes to the outermost handler.
                        Dim sheetname As String = ListOfSheetNames(wsname)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                    Catch ex As Exception
                        Dim sheetname As String = ListOfSheetNames(wsname)

                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname & Now.Millisecond
                    End Try
                Else
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))


                    wsname = GFName
                    Try
                        Dim sheetname As String = ListOfSheetNames(wsname)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                    Catch ex As Exception
                        Dim sheetname As String = ListOfSheetNames(wsname)

                        Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname & Now.Millisecond
                    End Try
                    Dim iClmCntr As Integer
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    ' Row 1 gets the grid's header texts, one cell per column starting at A1. This
                    ' is needed because the clipboard copy below excludes headers.
                    For iClmCntr = 0 To DGV_Display.Columns.Count - 1 Step 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iClmCntr + 1) = DGV_Display.Columns(iClmCntr).HeaderText.ToString()
                    Next

                    Dim ws As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value
                    With ws
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        ' EnableWithoutHeaderText together with SelectAll makes
                        ' GetClipboardContent produce only the data cells as tab-separated Unicode
                        ' text. That text replaces whatever the user had on the system clipboard,
                        ' and the clipboard is cleared after the paste.
                        DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        DGV_Display.SelectAll()
                        Dim aFile As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(aFile, TextDataFormat.UnicodeText)
                        ' In VB "+" binds tighter than "&", so RowCount + 1 is added before
                        ' concatenation. With 12 columns and 30 rows the range is "A2:" &
                        ' ConvertToLetter(12) & "31", one sheet row per grid row below the header.
                        .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                        .Paste()
                        Clipboard.Clear() ' Clear all content from system clipboard
                    End With
                    ' ws is handed to releaseObject1 only after the With block has finished using
                    ' it for the paste.
                    releaseObject1(ws)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' Row 2 is selected before FreezePanes so the split falls above it and the
                    ' header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' After autofit, each used column is checked through the selection. A column
                    ' wider than 80 is capped at 80 and wrapped, so a column autofitted to 120
                    ' becomes 80 with wrapped text, while one at 40 is left as it is.
                    For iLoopCntr As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iLoopCntr + 1).entirecolumn.select()

                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, iLoopCntr + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iLoopCntr + 1).select()
                    Next iLoopCntr
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try
                    ' Columns A to D are left-aligned, E to L right-aligned and row 1 centred, and
                    ' F to L get the Comma style. Column E, fed from the quantity list, is
                    ' right-aligned but keeps its general format. Each block has its own Try so
                    ' that one failing step does not skip the rest.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:D2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:L2").Select()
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
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:L").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                EndProgressBar()
                Try
                    ' The fallback XML file is deleted whether or not the parse in this run used
                    ' it, including on the branch where the grid had no rows.
                    If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter is applied to the region around A1, which covers the header row
                    ' and the pasted data.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try

                    ' Comparing a late-bound empty cell Value with Nothing yields True, and VB's
                    ' And evaluates all five tests. When the first five cells of row 2 are all
                    ' empty, whether because the grid had no rows or because those values were
                    ' blank, the sheet is cleared and only "No Records Found" remains.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 spans the full grid of a modern workbook. ClearContents
                        ' therefore removes the header row as well as the data, while cell
                        ' formatting stays.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End If
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        ' Reached after normal completion and after the outer catch. The two Excel flags are reset
        ' once more here whichever of those paths was taken.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
