' Queries an external service seven times for one system detail each (system name, Windows
' version, user, application path, current path, system date and time) and writes each answer into
' one cell of the last row of DGV_SysInfo. Each round puts a request envelope in RequestXML, calls
' Response_TallyRequest, removes question marks and encoded line breaks, and reads
' /ENVELOPE/BODY/DATA/RESULT; a missing response or a parse error ends the whole routine. Once all
' seven cells are filled, the grid is copied through the clipboard onto a new worksheet, turned
' into a label/value layout, and formatted. SysInfo calls releaseObject1 to free its worksheet
' reference.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Form whose grid DGV_SysInfo serves as a one-row staging table between the service responses and
''' the worksheet that SysInfo builds.
''' </summary>
Public Class Frm_SysInfo

    ''' <summary>
    ''' Runs the seven request rounds in a fixed order, because each round writes a fixed cell index
    ''' (0 to 6) and the later sheet layout depends on that order. Every exit path, including the
    ''' outer Catch, calls EndProgressBar before leaving, so the progress display opened below is
    ''' always closed.
    ''' </summary>
    Sub SysInfo()
        Try
            WINCER_PF.processThread.Show("Loading System Info Results...Please Wait")
            Dim lngReturnVal As String = Nothing
            ' Clears RequestXML so a failed assignment below cannot resend the previous request.
            RequestXML = Nothing
            Try
                ' The rounds differ only in the PARAM value and the target cell. Here SystemName
                ' goes to cell 0.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$SysInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>SystemName</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                lngReturnVal = Nothing
                ' Response_TallyRequest takes no argument. The request text is placed in
                ' RequestXML just before each call.
                lngReturnVal = Response_TallyRequest()
                Try
                    ' Removes every question mark from the response. If the response is Nothing,
                    ' Replace throws, the exception is swallowed, and the Nothing check below
                    ' stops the routine.
                    lngReturnVal = lngReturnVal.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                ' Called after every request. Any failure here is ignored, so parsing goes ahead
                ' regardless.
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Only this first round tells the user why it stopped. The later rounds exit silently
            ' on the same condition.
            If lngReturnVal = Nothing Then
                EndProgressBar()
                MessageBox.Show("Please Open Tally", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Try
                Dim input As String = lngReturnVal
                ' This strips encoded line breaks and &quot; entities before parsing. The CR+LF
                ' pair is listed first so it is removed as one match, e.g. "C:\App&#13;&#10;"
                ' becomes "C:\App". Any quotes inside a value are removed too.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                lngReturnVal = result
            Catch ex As Exception
            End Try

            ' Eight columns are created. The seven rounds fill indexes 0 through 6, and index 7
            ' keeps only its header.
            DGV_SysInfo.ColumnCount = 8

            Try
                Dim xdc As New Xml.XmlDocument
                ' A malformed response throws here and is handled by the Catch below, which ends
                ' the routine before any sheet is created.
                xdc.Load(New StringReader(lngReturnVal))
                Dim xdcnodelist As XmlNodeList = xdc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                Dim L_StrResponse As String = Nothing
                For Each xndParent As Xml.XmlNode In xdcnodelist
                    Dim xdcNodeDataList As XmlNodeList = xndParent.SelectNodes("DATA")
                    For Each xndChild As Xml.XmlNode In xdcNodeDataList
                        Try
                            ' If a DATA node has no RESULT child, the NullReferenceException is
                            ' swallowed and L_StrResponse keeps the previous DATA node's value, or
                            ' Nothing for the first node.
                            L_StrResponse = xndChild.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                        ' Always writes into the grid's last row. With several DATA nodes, each
                        ' one overwrites the same cell, so the last one wins. If the grid has no
                        ' rows, index -1 throws and the Catch below reports it.
                        DGV_SysInfo.Rows(DGV_SysInfo.RowCount - 1).Cells(0).Value = L_StrResponse
                    Next
                Next
            Catch ex As Exception
                ' On a parse failure, shows the exception text and exits, leaving the grid partly
                ' filled and no worksheet created.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Same round as above with PARAM WindowsVersion, written to cell 1.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$SysInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>WindowsVersion</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                lngReturnVal = Nothing
                lngReturnVal = Response_TallyRequest()
                Try
                    lngReturnVal = lngReturnVal.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' From here on, a missing response ends the routine without a message.
            If lngReturnVal = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = lngReturnVal
                ' Same entity cleanup as the first round: CR/LF entities and &quot; are removed
                ' before parsing.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                lngReturnVal = result
            Catch ex As Exception
            End Try

            Try
                Dim xdc As New Xml.XmlDocument
                xdc.Load(New StringReader(lngReturnVal))
                Dim xdcnodelist As XmlNodeList = xdc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                Dim L_StrResponse As String = Nothing
                For Each xndParent As Xml.XmlNode In xdcnodelist
                    Dim xdcNodeDataList As XmlNodeList = xndParent.SelectNodes("DATA")
                    For Each xndChild As Xml.XmlNode In xdcNodeDataList
                        Try
                            L_StrResponse = xndChild.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                        ' Cell 1 holds the WindowsVersion answer.
                        DGV_SysInfo.Rows(DGV_SysInfo.RowCount - 1).Cells(1).Value = L_StrResponse
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            Try
                ' WindowsUser round, written to cell 2.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$SysInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>WindowsUser</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                lngReturnVal = Nothing
                lngReturnVal = Response_TallyRequest()
                Try
                    lngReturnVal = lngReturnVal.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            If lngReturnVal = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = lngReturnVal
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                lngReturnVal = result
            Catch ex As Exception
            End Try


            Try
                Dim xdc As New Xml.XmlDocument
                xdc.Load(New StringReader(lngReturnVal))
                Dim xdcnodelist As XmlNodeList = xdc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                Dim L_StrResponse As String = Nothing
                For Each xndParent As Xml.XmlNode In xdcnodelist
                    Dim xdcNodeDataList As XmlNodeList = xndParent.SelectNodes("DATA")
                    For Each xndChild As Xml.XmlNode In xdcNodeDataList
                        Try
                            L_StrResponse = xndChild.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                        ' Cell 2 holds the WindowsUser answer.
                        DGV_SysInfo.Rows(DGV_SysInfo.RowCount - 1).Cells(2).Value = L_StrResponse
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            Try
                ' ApplicationPath round, written to cell 3.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$SysInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>ApplicationPath</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                lngReturnVal = Nothing
                lngReturnVal = Response_TallyRequest()
                Try
                    lngReturnVal = lngReturnVal.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            If lngReturnVal = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = lngReturnVal
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                lngReturnVal = result
            Catch ex As Exception
            End Try

            Try
                Dim xdc As New Xml.XmlDocument
                xdc.Load(New StringReader(lngReturnVal))
                Dim xdcnodelist As XmlNodeList = xdc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                Dim L_StrResponse As String = Nothing
                For Each xndParent As Xml.XmlNode In xdcnodelist
                    Dim xdcNodeDataList As XmlNodeList = xndParent.SelectNodes("DATA")
                    For Each xndChild As Xml.XmlNode In xdcNodeDataList
                        Try
                            L_StrResponse = xndChild.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                        ' Cell 3 holds the ApplicationPath answer.
                        DGV_SysInfo.Rows(DGV_SysInfo.RowCount - 1).Cells(3).Value = L_StrResponse
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            Try
                ' CurrentPath round, written to cell 4.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$SysInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>CurrentPath</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                lngReturnVal = Nothing
                lngReturnVal = Response_TallyRequest()
                Try
                    lngReturnVal = lngReturnVal.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            If lngReturnVal = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = lngReturnVal
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                lngReturnVal = result
            Catch ex As Exception
            End Try

            Try
                Dim xdc As New Xml.XmlDocument
                xdc.Load(New StringReader(lngReturnVal))
                Dim xdcnodelist As XmlNodeList = xdc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                Dim L_StrResponse As String = Nothing
                For Each xndParent As Xml.XmlNode In xdcnodelist
                    Dim xdcNodeDataList As XmlNodeList = xndParent.SelectNodes("DATA")
                    For Each xndChild As Xml.XmlNode In xdcNodeDataList
                        Try
                            L_StrResponse = xndChild.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                        ' Cell 4 holds the CurrentPath answer.
                        DGV_SysInfo.Rows(DGV_SysInfo.RowCount - 1).Cells(4).Value = L_StrResponse
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            Try
                ' SystemDate round, written to cell 5. Its response is reshaped by four literal
                ' replacements before the usual cleanup.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$SysInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>SystemDate</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                lngReturnVal = Nothing
                lngReturnVal = Response_TallyRequest()
                Try
                    lngReturnVal = lngReturnVal.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Four replacements in this order move the JD attribute value into element text. For
            ' example, <RESULT TYPE="Date" JD="45000"></RESULT> becomes <RESULT
            ' JD="45000"></RESULT>, then <RESULT  ><JD>45000"></RESULT>, then <RESULT
            ' ><JD>45000"></JD></RESULT>, and finally <RESULT  ><JD>45000</JD></RESULT>.
            Try
                Dim Input = lngReturnVal
                Dim pattern = "TYPE=""Date"""
                Dim replacement = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim Result As String = rgx.Replace(Input, replacement)
                lngReturnVal = Result
            Catch ex As Exception
            End Try
            Try
                Dim Input = lngReturnVal
                ' Turns the attribute opening into a child element opening. The leading > closes
                ' the RESULT start tag.
                Dim pattern = "JD="""
                Dim replacement = "><JD>"
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim Result As String = rgx.Replace(Input, replacement)
                lngReturnVal = Result
            Catch ex As Exception
            End Try
            Try
                Dim Input = lngReturnVal
                ' Closes the new JD element just before every RESULT end tag.
                Dim pattern = "</RESULT>"
                Dim replacement = "</JD></RESULT>"
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim Result As String = rgx.Replace(Input, replacement)
                lngReturnVal = Result
            Catch ex As Exception
            End Try
            Try
                Dim Input = lngReturnVal
                ' Drops the quote and bracket left from the attribute, and only where they sit
                ' directly before </JD>.
                Dim pattern = """></JD>"
                Dim replacement = "</JD>"
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim Result As String = rgx.Replace(Input, replacement)
                lngReturnVal = Result
            Catch ex As Exception
            End Try
            ' This check comes after the replacements. Replace on a Nothing input throws, the
            ' exception is swallowed, and the routine still stops here.
            If lngReturnVal = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = lngReturnVal
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                lngReturnVal = result

            Catch ex As Exception
            End Try

            Try
                Dim xdc As New Xml.XmlDocument
                xdc.Load(New StringReader(lngReturnVal))
                Dim xdcnodelist As XmlNodeList = xdc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                Dim L_StrResponse As String = Nothing
                For Each xndParent As Xml.XmlNode In xdcnodelist
                    Dim xdcNodeDataList As XmlNodeList = xndParent.SelectNodes("DATA")
                    For Each xndChild As Xml.XmlNode In xdcNodeDataList
                        Try
                            L_StrResponse = xndChild.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                        ' The + operator converts the RESULT text to a number and adds 1, so
                        ' "45000" becomes 45001. Non-numeric text throws, and the Catch below
                        ' reports it.
                        L_StrResponse = L_StrResponse + 1
                        ' Cell 5 holds the adjusted date number. After the transpose below, this
                        ' value ends up in B6, which gets a date format.
                        DGV_SysInfo.Rows(DGV_SysInfo.RowCount - 1).Cells(5).Value = L_StrResponse
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            Try
                ' SystemTimeHMS round, written to cell 6.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$SysInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>SystemTimeHMS</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                lngReturnVal = Nothing
                lngReturnVal = Response_TallyRequest()
                Try
                    lngReturnVal = lngReturnVal.Replace("?", "")
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Unlike the other rounds, an exception from the request call itself ends the
                ' routine here.
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            If lngReturnVal = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = lngReturnVal
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                lngReturnVal = result
            Catch ex As Exception
            End Try

            Try
                Dim xdc As New Xml.XmlDocument
                xdc.Load(New StringReader(lngReturnVal))
                Dim xdcnodelist As XmlNodeList = xdc.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                Dim L_StrResponse As String = Nothing
                For Each xndParent As Xml.XmlNode In xdcnodelist
                    Dim xdcNodeDataList As XmlNodeList = xndParent.SelectNodes("DATA")
                    For Each xndChild As Xml.XmlNode In xdcNodeDataList
                        Try
                            L_StrResponse = xndChild.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception
                        End Try
                        ' Cell 6 holds the SystemTimeHMS answer.
                        DGV_SysInfo.Rows(DGV_SysInfo.RowCount - 1).Cells(6).Value = L_StrResponse
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
            ' GFName is read again below as the key passed to ListOfSheetNames for the new sheet's
            ' name.
            GFName = "SystemInfo"
            Try
                ' Failures from GetCompanyName are ignored, so the sheet is still produced.
                GetCompanyName()
            Catch ex As Exception
            End Try
            ' Fills the activity-log globals. Each Excel lookup below is wrapped separately, so
            ' having no open workbook or sheet leaves that value unchanged instead of stopping the
            ' routine.
            ALgReActualFuncName = "SystemInfo"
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
            ' Stops with a message if the grid has no rows to export.
            If DGV_SysInfo.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' Passes the active sheet as the After argument, so the new sheet is inserted right
            ' after it and becomes the active sheet that the code below writes to.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim RequestName As String
            RequestName = GFName
            Try
                ' The sheet name is "Mst_" plus the looked-up text. If the lookup or rename fails,
                ' for example because the name is already taken, the sheet keeps its default name.
                Dim v As String = ListOfSheetNames(RequestName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & v
            Catch ex As Exception
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            ' Writes the grid's eight header texts into row 1, columns A to H.
            For intLoop As Integer = 0 To DGV_SysInfo.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intLoop + 1) = DGV_SysInfo.Columns(intLoop).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Copies cell values without header text, so the pasted block starts in row 2,
                ' directly under the headers written above.
                DGV_SysInfo.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_SysInfo.SelectAll()
                ' Uses the clipboard as the transfer path, which replaces whatever the user had on
                ' the clipboard. It is cleared after pasting.
                Dim MyText = TryCast(DGV_SysInfo.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(MyText, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the column given by ConvertToLetter for the grid's
                ' column count, and down to row RowCount + 1.
                .Range("A2:" & ConvertToLetter(DGV_SysInfo.ColumnCount) & (DGV_SysInfo.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' Releases this COM reference. Later calls reach the sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Caps any column wider than 80 at 80 and turns on wrapping so long paths stay
            ' readable.
            For jnjncol = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, jnjncol + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jnjncol + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, jnjncol + 1).select()
            Next
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Selects the contiguous block from A1 to the right and downward, then pastes it
                ' transposed at A3. The fourth PasteSpecial argument is Transpose.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                Globals.ThisAddIn.Application.ActiveSheet.rows("1:2").Select()
                ' Deletes the original header and value rows, so the transposed block moves up to
                ' A1. With one data row, A1:H2 becomes A1:B8: labels in column A, values in column
                ' B.
                Globals.ThisAddIn.Application.Selection.Delete(Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.Columns.AutoFit()
            Catch ex As Exception
            End Try
            Try
                ' Row 6 holds the sixth grid column (SystemDate), so its value in B6 gets a long
                ' date format with the weekday and month name.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B6").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "[$-F800]dddd, mmmm dd,yyyy"
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
                HormoniseColName()
                HormoniseWorksheetName()

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            EndProgressBar()
            Try
                ' Deletes the file that GetNewXMLFile writes at the same relative path, if it
                ' exists. Errors are ignored.
                If (File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' Left-aligns and vertically centers the label cells A1:A7 and clears wrap, indent
                ' and merge settings. B1 gets the same settings below.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:A7").Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Catches anything not handled by the inner blocks, closes the progress display and
            ' shows the exception text.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Maps two-digit month strings "01" to "12" to three-letter English names. Any other input,
    ''' such as "1" or "13", is returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then Return "Jan"
            If Num = "02" Then Return "Feb"
            If Num = "03" Then Return "Mar"
            If Num = "04" Then Return "Apr"
            If Num = "05" Then Return "May"
            If Num = "06" Then Return "Jun"
            If Num = "07" Then Return "Jul"
            If Num = "08" Then Return "Aug"
            If Num = "09" Then Return "Sep"
            If Num = "10" Then Return "Oct"
            If Num = "11" Then Return "Nov"
            If Num = "12" Then Return "Dec"
        Catch ex As Exception
        End Try
        Return Num
    End Function
    ''' <summary>
    ''' Rewrites XmlStr to test_Db.XML line by line after deleting any existing copy, leaving out
    ''' every line that contains a UDF: opening or closing tag. Any failure is swallowed, so the
    ''' file may be missing afterwards.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                If (File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Dim strArr() As String
            ' CRLF comes first among the separators, so a Windows line break splits once instead
            ' of leaving an empty line between CR and LF.
            strArr = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim myList As List(Of String) = New List(Of String)(strArr)
            ' Walks backwards so that RemoveAt does not shift indexes that are still to be
            ' visited. Each matching line is removed whole, including any other text on it.
            For intIndex As Integer = myList.Count - 1 To 0 Step -1
                If myList(intIndex).Contains("<UDF:") Or myList(intIndex).Contains("</UDF:") Then
                    myList.RemoveAt(intIndex)
                End If
            Next
            ' Writes through GlobalVariable1.pfFolderPath, and WriteAllLines adds a line break
            ' after every kept line.
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", myList)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Releases the COM wrapper for obj and then forces a garbage collection in the Finally block,
    ''' so the collection runs even if the release throws.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
                ' obj is passed ByVal, so setting it to Nothing clears only this local copy and
                ' not the caller's variable.
                obj = Nothing
            Catch ex As Exception
                obj = Nothing
            End Try
        Finally
            GC.Collect()
        End Try
    End Sub
End Class
