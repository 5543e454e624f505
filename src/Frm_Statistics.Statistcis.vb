' Builds statistics sheets in the active Excel workbook from an XML export. One request envelope
' is built from the form's date options, and the response is cleaned and regex-patched so that
' each STATNAME sits inside its own STAT element. Up to three checked passes (zero direct value,
' non-zero direct value, all entries) then parse that same response into their own grids, in the
' order equal, greater, all. Each pass that yields rows adds a worksheet after the active one,
' pastes its grid through the clipboard, formats it, drops the third column and deletes rows whose
' column B is blank, which is how the pass's filter reaches the sheet. Unless TCAAT_Rerun_Status
' is "Yes", each pass is also logged through TCAAT_AddTo_Table, and the form closes at the end.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports WINEXCEL = Microsoft.Office.Interop.Excel
Imports WINPOWERPNT = Microsoft.Office.Interop.PowerPoint
Imports WINORD = Microsoft.Office.Interop.Word
Imports WINOL = Microsoft.Office.Interop.Outlook
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

#Region "Statistics"
    ''' <summary>
    ''' Runs the whole report in one call: check the options, request, clean the response, then the
    ''' equal, greater and all passes, each guarded by its checkbox. It reads the three checkboxes,
    ''' both radio buttons, both date pickers and the three grids. The grids are only appended to
    ''' here and are not cleared by this method.
    ''' </summary>
    Sub Statistcis()
        ' Both settings stay off for the run so the many Select calls on sheets neither repaint
        ' nor raise prompts; the closing lines and most error exits turn them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' At least one of the three passes must be chosen, since each output sheet comes only from
        ' a checked pass.
        If (Chk_Equal.Checked = False) And (Chk_Greater.Checked = False) And (Chk_All.Checked = False) Then
            MessageBox.Show("Please select at least one option to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            STartProgressBar()
            Dim ResponseXML As String = Nothing
            ' RequestXML is a shared field, not a local. It is set here, and
            ' Response_TallyRequest, which takes no arguments, is called right after. If neither
            ' radio button is checked, it stays Nothing.
            RequestXML = Nothing
            Try
                If Rb_TallyGateway.Checked Then
                    ' Whole-period request: unlike the custom branch, no from or to date is placed
                    ' in STATICVARIABLES.
                    RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    ' Dates are built from Day, Month and Year with no zero padding, so day 5 of
                    ' month 3 is written as 5/3/ followed by the four-digit year, in day-first
                    ' order.
                    RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Try
                    ' Kept in gReSecFld so that each pass's activity log entry can copy the exact
                    ' request into ALgReSecFld.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                ResponseXML = Nothing
                ' Any exception thrown by the call reaches the Catch below, which stops the run
                ' with a connection message before any parsing.
                ResponseXML = Response_TallyRequest()
                Try
                    ' Removes every question mark from the text. If the call returned Nothing,
                    ' this step and the regex steps below throw and are ignored, and the Nothing
                    ' check further down then ends the run.
                    ResponseXML = ResponseXML.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Exits with the form still open and nothing written to the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Try
                Dim str1 As String = ResponseXML


                ' The response is treated as having STATNAME elements as siblings of the STATVALUE
                ' elements. Wrapping each opening tag turns <STATNAME>Sales</STATNAME> into
                ' <STAT><STATNAME>Sales</STATNAME></STAT>, once this step and the closing-tag step
                ' below have both run, so names can be selected as STAT nodes.
                Dim rgxMTSTATNAME As New Regex("<STATNAME>", RegexOptions.Compiled)
                Dim repMTSTATNAME As String = rgxMTSTATNAME.Replace(str1, "<STAT><STATNAME>")
                ResponseXML = repMTSTATNAME


            Catch ex As Exception

            End Try
            Try

                Dim str3 As String = ResponseXML
                Dim rgxMTSTATNAME1 As New Regex("</STATNAME>", RegexOptions.Compiled)
                ' Pairs with the opening-tag replacement above. Both must run, or the text is no
                ' longer well-formed and Load fails.
                Dim repMTSTATNAME1 As String = rgxMTSTATNAME1.Replace(str3, "</STATNAME></STAT>")
                ResponseXML = repMTSTATNAME1
            Catch ex As Exception

            End Try

            ' A String compared with Nothing by = in Visual Basic is also true for an empty
            ' string, so both a missing and an empty response end the run here.
            If ResponseXML = Nothing Then
                EndProgressBar()
                Exit Sub
            Else
                Try
                    Dim strEntities As String = ResponseXML
                    ' Strips encoded carriage returns, line feeds and quotes so that names and
                    ' values read as single-line text. The CRLF pair is the first alternative, so
                    ' it is removed as one match.
                    Dim rgxEntities As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim rep As String = rgxEntities.Replace(strEntities, "")
                    ResponseXML = rep
                Catch ex As Exception
                End Try
            End If


            ' Equal pass: keeps only statistics whose direct value is zero and shows them on a
            ' sheet named from Sts_Active_0_ or Sts_Custom_0_.
            If Chk_Equal.Checked Then
                Try
                    ' The character with code 5 is not allowed in XML 1.0 text, and leaving it in
                    ' would make Load fail, so it is turned into a space first.
                    ResponseXML = ResponseXML.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Dim xmlDoc As XmlDocument
                Try
                    xmlDoc = New XmlDocument()
                    Try
                        ' If loading from the string fails, GetNewXMLFile is given the text and
                        ' the document is loaded from the fixed test_Db.XML path. That file is
                        ' deleted after all passes.
                        xmlDoc.Load(New IO.StringReader(ResponseXML))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseXML)
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim skuNodes As XmlNodeList
                    Dim xNode As XmlNode
                    ' /ENVELOPE is an absolute path, so this returns the root element when it is
                    ' named ENVELOPE, and an empty list otherwise, in which case no rows are
                    ' added.
                    skuNodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                    Dim STName As String = ""
                    For Each xNode In skuNodes
                        Dim j As Integer = 0
                        ' STAT nodes are direct children of ENVELOPE here, because of the regex
                        ' wrapping above.
                        Dim childNodes As XmlNodeList = xNode.SelectNodes("STAT")

                        For Each xNode1 As XmlNode In childNodes
                            Try
                                ' If a STAT has no STATNAME, the error is ignored and STName keeps
                                ' the previous statistic's name.
                                STName = xNode1.SelectSingleNode("STATNAME").InnerText

                            Catch ex As Exception
                            End Try
                            Dim k As Integer = 0
                            Try
                                ' Names and values are paired by position under ENVELOPE. The STAT
                                ' at index j takes the STATVALUE at index k = j, so the second
                                ' name (j = 1) gets the second value. Every STATVALUE is scanned
                                ' for each STAT, so the work grows with the square of the count,
                                ' and names beyond the last value get no row.
                                Dim childNodes1 As XmlNodeList = xNode.SelectNodes("STATVALUE")
                                For Each xNode2 As XmlNode In childNodes1
                                    If j = k Then
                                        Dim Direct As String = Nothing
                                        Dim Cancell As String = Nothing
                                        Try
                                            ' A missing STATDIRECT or STATCANCELLED leaves that
                                            ' variable Nothing rather than stopping the pass.
                                            Direct = xNode2.SelectSingleNode("STATDIRECT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Cancell = xNode2.SelectSingleNode("STATCANCELLED").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            ' The row is added before its cells are filled. If a
                                            ' later step in this Try throws, the row keeps only
                                            ' its name, with blank B and C cells.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = STName
                                            If Chk_Equal.Checked Then
                                                ' The text is converted to a number for the
                                                ' comparison. "0" is kept in column B and "12"
                                                ' becomes "", so after the blank-B rows are deleted
                                                ' only zero-value statistics remain. Text that
                                                ' cannot be converted throws, the error is caught,
                                                ' and column B stays empty.
                                                If Direct = 0 Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Direct
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                                End If
                                            End If

                                            ' The cancelled value goes in the grid's third column,
                                            ' which becomes sheet column C and is deleted after
                                            ' pasting.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Cancell

                                        Catch ex As Exception
                                        End Try
                                    End If
                                    k = k + 1
                                Next
                            Catch ex As Exception
                            End Try
                            j = j + 1
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    ' Any load or parse failure ends the whole method here, so later passes do not
                    ' run.
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                If Rb_TallyGateway.Checked Then
                    ' GFName serves as the logged function name and as the key passed to
                    ' ListOfSheetNames for the sheet name. If no radio button is checked, it keeps
                    ' its earlier value.
                    GFName = "Sts_Active_0_"
                ElseIf Rb_Custom.Checked Then
                    GFName = "Sts_Custom_0_"
                End If
                Try
                    ' On a rerun, logging is skipped and only the sheet is rebuilt.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        ' These values are captured before the output sheet is added, so
                        ' ActivityLogWrkShtName names the sheet that was active when the pass
                        ' began.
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
                        ' The same fixed value is logged by all three passes.
                        ALgReintFld = "All"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
                ' An empty equal result does not end the run if another pass is checked. GoTo
                ' Equal_Done skips sheet creation and goes on to the greater and all passes.
                If DGV_Display.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If Chk_Greater.Checked Or Chk_All.Checked Then GoTo Equal_Done
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
                ' Worksheets.Add with only the After argument places the new sheet right after the
                ' active one and makes it active. Every later ActiveSheet call in this pass refers
                ' to it, and a later pass adds its own sheet after this one.
                Dim WS2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim txtFilePath As String = GFName
                Try
                    ' The name from ListOfSheetNames gets the Vch_ prefix. If Excel rejects it,
                    ' for example as a duplicate, the error is ignored and the sheet keeps its
                    ' default name.
                    Dim txtFileName As String = ListOfSheetNames(txtFilePath)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & txtFileName
                Catch ex As Exception
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim c As Integer
                ' Grid columns are 0-based and Excel columns are 1-based, so grid column c goes to
                ' sheet column c + 1, giving the header row.
                For c = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_Display.Columns(c).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Headers are left out of the copy because row 1 already holds them, so the
                    ' paste starts at row 2.
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    DGV_Display.SelectAll()

                    ' GetClipboardContent of all cells gives tab-separated text with one line per
                    ' row. Pasting that text splits tabs into columns and lines into rows.
                    Dim MyGenericString As String = TryCast(DGV_Display.GetClipboardContent.GetData(DataFormats.UnicodeText), String)

                    ' This replaces whatever was on the system clipboard, and it is cleared again
                    ' right after pasting.
                    System.Windows.Forms.Clipboard.SetText(MyGenericString, TextDataFormat.UnicodeText)

                    ' The target runs from A2 to the last grid column's letter in row RowCount +
                    ' 1. For example, 3 columns and 10 rows give A2:C11.
                    .Range("A2" & ":" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' The worksheet reference is released here. The formatting below reaches the sheet
                ' again through ActiveSheet, not through this variable.
                releaseObject1(xlWorkSheet)

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit()

                    .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes everything above it, so the
                    ' header row stays in view while scrolling.
                    .Rows(2).Select()
                    With .Application.ActiveWindow
                        .FreezePanes = True
                    End With


                    .cells(1, 1).select()
                    With .Cells(1, 1)
                        .Entirerow.VerticalAlignment = WINEXCEL.XlVAlign.xlVAlignCenter
                        .EntireRow.HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignCenter
                        .EntireRow.font.bold = True
                    End With
                    .columns.autofit()

                    ' Columns that autofit wider than 80 are capped at 80 with wrapping. A column
                    ' that autofit to 120 becomes 80 wide with its text wrapped onto more lines.
                    For i = 0 To .UsedRange.columns.count - 1
                        .cells(1, i + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            .cells(1, i + 1).entirecolumn.WrapText = True

                        End If
                        .cells(1, i + 1).select()
                    Next
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    .Columns("A:A").Select()
                    ' In Excel's Replace, the tilde makes ? a literal character instead of a
                    ' one-character wildcard. So any " ? " inside a column A cell becomes "-", and
                    ' "Sales ? Purchase" becomes "Sales-Purchase".
                    Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ", Replacement:="-", LookAt:=WINEXCEL.XlLookAt.xlPart, SearchOrder:=WINEXCEL.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    Try
                        ' Drops the cancelled column, so the sheet keeps only the name and direct
                        ' value.
                        .Columns("C:C").EntireColumn.Delete()
                    Catch ex As Exception

                    End Try

                    Try
                        ' This is the step that applies the pass's filter on the sheet: every row
                        ' whose B cell is blank is removed. SpecialCells raises an error when no
                        ' blank cell exists, and that error is ignored.
                        .Columns("B").SpecialCells(WINEXCEL.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception

                    End Try

                    Try
                        .Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        ' Columns B through G are right-aligned as whole columns, whether or not
                        ' they hold data.
                        .Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter with no arguments toggles the filter on the region around
                            ' A1. On a freshly added sheet, this turns it on.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try


                        FreezeHeaderRow()
                        .cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    Try
                        .Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    ' The progress bar is ended after each pass and is not restarted for later
                    ' passes.
                    EndProgressBar()
                End With
            End If
' Also the jump target for an empty equal result, so that the remaining checked passes still run.
Equal_Done:
            ' Greater pass: the inverse of the equal pass. It uses DGV_Display1 and keeps only
            ' statistics whose direct value is non-zero.
            If Chk_Greater.Checked Then
                Try
                    ResponseXML = ResponseXML.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Dim xmlDoc As XmlDocument
                Try
                    xmlDoc = New XmlDocument()
                    Try
                        xmlDoc.Load(New IO.StringReader(ResponseXML))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseXML)
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim skuNodes As XmlNodeList
                    Dim xNode As XmlNode
                    skuNodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                    Dim STName As String = ""
                    For Each xNode In skuNodes
                        Dim j As Integer = 0
                        Dim childNodes As XmlNodeList = xNode.SelectNodes("STAT")

                        For Each xNode1 As XmlNode In childNodes
                            Try
                                STName = xNode1.SelectSingleNode("STATNAME").InnerText
                            Catch ex As Exception
                            End Try
                            Dim k As Integer = 0
                            Try
                                Dim childNodes1 As XmlNodeList = xNode.SelectNodes("STATVALUE")
                                For Each xNode2 As XmlNode In childNodes1
                                    If j = k Then
                                        Dim Direct As String = Nothing
                                        Dim Cancell As String = Nothing
                                        Try
                                            Direct = xNode2.SelectSingleNode("STATDIRECT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Cancell = xNode2.SelectSingleNode("STATCANCELLED").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            DGV_Display1.Rows.Add()
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = STName
                                            If Chk_Greater.Checked Then
                                                ' A zero value becomes "", so its row is deleted
                                                ' later, while "12" is kept. Unconvertible text
                                                ' throws, and the row's B cell stays empty.
                                                If Direct = 0 Then
                                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = ""
                                                Else
                                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = Direct
                                                End If
                                            End If

                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = Cancell

                                        Catch ex As Exception
                                        End Try
                                    End If
                                    k = k + 1
                                Next
                            Catch ex As Exception
                            End Try
                            j = j + 1
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                ' The Gr0 names keep this sheet and its log entry apart from the equal pass's.
                If Rb_TallyGateway.Checked Then
                    GFName = "Sts_Active_Gr0_"
                ElseIf Rb_Custom.Checked Then
                    GFName = "Sts_Custom_Gr0_"
                End If
                Try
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
                        ALgReintFld = "All"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
                ' Unlike the equal pass, an empty result here exits the method, so the all pass
                ' does not run in that case.
                If DGV_Display1.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
                ' The new sheet goes after the currently active sheet, which is the equal pass's
                ' sheet if one was created.
                Dim WS2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim txtFilePath As String = GFName
                Try
                    Dim txtFileName As String = ListOfSheetNames(txtFilePath)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & txtFileName
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Dim c As Integer
                For c = 0 To DGV_Display1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_Display1.Columns(c).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    DGV_Display1.SelectAll()

                    Dim MyGenericString As String = TryCast(DGV_Display1.GetClipboardContent.GetData(DataFormats.UnicodeText), String)

                    System.Windows.Forms.Clipboard.SetText(MyGenericString, TextDataFormat.UnicodeText)

                    .Range("A2" & ":" & ConvertToLetter(DGV_Display1.ColumnCount) & DGV_Display1.RowCount + 1, misValue).Select()

                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit()

                    .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignLeft
                    .Rows(2).Select()
                    With .Application.ActiveWindow
                        .FreezePanes = True
                    End With


                    .cells(1, 1).select()
                    With .Cells(1, 1)
                        .Entirerow.VerticalAlignment = WINEXCEL.XlVAlign.xlVAlignCenter
                        .EntireRow.HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignCenter
                        .EntireRow.font.bold = True
                    End With
                    .columns.autofit()

                    For i = 0 To .UsedRange.columns.count - 1
                        .cells(1, i + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            .cells(1, i + 1).entirecolumn.WrapText = True

                        End If
                        .cells(1, i + 1).select()
                    Next
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    .Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ", Replacement:="-", LookAt:=WINEXCEL.XlLookAt.xlPart, SearchOrder:=WINEXCEL.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    Try
                        .Columns("C:C").EntireColumn.Delete()
                    Catch ex As Exception

                    End Try

                    Try
                        .Columns("B").SpecialCells(WINEXCEL.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception

                    End Try

                    Try
                        .Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        .Range("B2:G2").Select()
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


                        FreezeHeaderRow()
                        .cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    Try
                        .Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    EndProgressBar()
                End With
            End If
            ' All pass: copies every statistic with its direct value unchanged into DGV_Display2.
            If Chk_All.Checked Then
                Try
                    ResponseXML = ResponseXML.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Dim xmlDoc As XmlDocument
                Try
                    xmlDoc = New XmlDocument()
                    Try
                        xmlDoc.Load(New IO.StringReader(ResponseXML))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseXML)
                        xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Dim skuNodes As XmlNodeList
                    Dim xNode As XmlNode
                    skuNodes = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                    Dim STName As String = ""
                    For Each xNode In skuNodes
                        Dim j As Integer = 0
                        Dim childNodes As XmlNodeList = xNode.SelectNodes("STAT")

                        For Each xNode1 As XmlNode In childNodes
                            Try
                                STName = xNode1.SelectSingleNode("STATNAME").InnerText
                            Catch ex As Exception
                            End Try
                            Dim k As Integer = 0
                            Try
                                Dim childNodes1 As XmlNodeList = xNode.SelectNodes("STATVALUE")
                                For Each xNode2 As XmlNode In childNodes1
                                    If j = k Then
                                        Dim Direct As String = Nothing
                                        Dim Cancell As String = Nothing
                                        Try
                                            Direct = xNode2.SelectSingleNode("STATDIRECT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Cancell = xNode2.SelectSingleNode("STATCANCELLED").InnerText
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            DGV_Display2.Rows.Add()
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = STName

                                            If Chk_All.Checked Then
                                                ' Direct is written as it is. A row is dropped later
                                                ' only when STATDIRECT was missing or the row failed
                                                ' part way.
                                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = Direct
                                            End If

                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = Cancell

                                        Catch ex As Exception
                                        End Try
                                    End If
                                    k = k + 1
                                Next
                            Catch ex As Exception
                            End Try
                            j = j + 1
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try


                If Rb_TallyGateway.Checked Then
                    GFName = "Sts_Active_All"
                ElseIf Rb_Custom.Checked Then
                    GFName = "Sts_Custom_All"
                End If
                Try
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
                        ALgReintFld = "All"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try
                ' An empty result ends the run without creating a sheet.
                If DGV_Display2.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
                ' The sheet is added after the active one, so it follows any sheet from the
                ' earlier passes.
                Dim WS2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim txtFilePath As String = GFName
                Try
                    Dim txtFileName As String = ListOfSheetNames(txtFilePath)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & txtFileName
                Catch ex As Exception
                End Try
                Try

                    Delimiters()
                Catch ex As Exception
                End Try
                Dim c As Integer
                For c = 0 To DGV_Display2.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_Display2.Columns(c).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    DGV_Display2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    DGV_Display2.SelectAll()

                    Dim MyGenericString As String = TryCast(DGV_Display2.GetClipboardContent.GetData(DataFormats.UnicodeText), String)

                    System.Windows.Forms.Clipboard.SetText(MyGenericString, TextDataFormat.UnicodeText)

                    .Range("A2" & ":" & ConvertToLetter(DGV_Display2.ColumnCount) & DGV_Display2.RowCount + 1, misValue).Select()

                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)

                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit()

                    .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignLeft
                    .Rows(2).Select()
                    With .Application.ActiveWindow
                        .FreezePanes = True
                    End With


                    .cells(1, 1).select()
                    With .Cells(1, 1)
                        .Entirerow.VerticalAlignment = WINEXCEL.XlVAlign.xlVAlignCenter
                        .EntireRow.HorizontalAlignment = WINEXCEL.XlHAlign.xlHAlignCenter
                        .EntireRow.font.bold = True
                    End With
                    .columns.autofit()

                    For i = 0 To .UsedRange.columns.count - 1
                        .cells(1, i + 1).entirecolumn.select()
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            .cells(1, i + 1).entirecolumn.WrapText = True

                        End If
                        .cells(1, i + 1).select()
                    Next
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    .Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:=" ~? ", Replacement:="-", LookAt:=WINEXCEL.XlLookAt.xlPart, SearchOrder:=WINEXCEL.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    Try
                        .Columns("C:C").EntireColumn.Delete()

                    Catch ex As Exception

                    End Try

                    Try
                        .Columns("B").SpecialCells(WINEXCEL.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Catch ex As Exception

                    End Try

                    ' This pass sets no AutoFilter inside its own block.
                    Try
                        .Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        .Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        .cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    Try
                        .Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                    EndProgressBar()
                End With
            End If

            Try
                ' Removes the file used by the load fallback. If it does not exist or cannot be
                ' deleted, nothing happens.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' Acts on the sheet created by the all-entries pass, which sets no filter of its own,
            ' under the same toggle rule as the per-pass call.
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                If Chk_All.Checked Then Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' These run again on whatever sheet is now active, which is the last sheet
                ' created, or the original sheet if no pass produced one.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try


            ' Called a second time for the last pass's sheet, after its own call inside the pass
            ' block.
            FreezeHeaderRow()
            With Globals.ThisAddIn.Application.ActiveSheet

                .cells(1, 1).select()
            End With
            ' The same close-and-restore steps are repeated after the Try, so they also run when
            ' the Catch below was taken.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' This is the catch-all for errors outside the inner handlers, such as a failure while
            ' adding a sheet or pasting. Sheets already created stay in the workbook.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
#End Region

End Class
