' Runs the relative size factor export. A button handler checks the chosen period, sends an XML
' export request through GlobalVariable1, rewrites the XML reply, parses it into the DGV_Display
' grid, cleans its numeric columns, and copies the grid into a new worksheet of the active Excel
' workbook. On that sheet it applies number styles, an autofilter and a descending sort on the
' value column, then adds a rounded ratio column and reorders the columns. Excel screen updating
' and alerts are off during the run, and the request text, sheet names and activity log data pass
' through shared fields of GlobalVariable1.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_TCAATRSF
    Inherits System.Windows.Forms.Form

#Region "Command OK Button"

    ''' <summary>
    ''' The handler runs in fixed stages: validate the dates, request and fetch the XML, rewrite it,
    ''' parse it into the grid, clean the numbers, log the activity, build the sheet, and format and
    ''' reshape it. Most steps sit in their own Try with an empty Catch, so a failing step is
    ''' skipped silently and the next one still runs on whatever state is left.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        '===============================================
        '============ To Check whether date 1 higher than date 2 
        '================================================

        If CDate(Dtp_StartDate.Value.Date) > CDate(Dtp_EndDate.Value.Date) Then
            ' Only the date parts are compared, so equal start and end dates pass. This exit
            ' happens before screen updating and alerts are turned off, so nothing needs restoring
            ' here.
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        '==============Ticket #17953
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Screen updating and alerts are turned back on at each early exit below and again at the
        ' end of the method, so any new exit path must restore them too.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        GlobalVariable1.StartProgressBar1()
        Dim sResponse As String = Nothing
        ' RequestXML is cleared first, so if neither radio button is checked the request stays
        ' Nothing.
        GlobalVariable1.RequestXML = Nothing
        '===============Ticket #17953
        Try
            ' The Rb_TallyGateway request asks for the same report fields as the custom one but
            ' sends no SVFROMDATE or SVTODATE, so the date pickers only affect the request when
            ' Rb_Custom is chosen.
            If Rb_TallyGateway.Checked = True Then 'Ticket #17619
                '---------------Ticket #11412-----------
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>TNetSA RelativeSizeFactor</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA RelativeSizeFactor"" ISMODIFY=""Yes""><ADD> SET:TNETSAShowParent :""Yes""</ADD><ADD> SET:TNETSAShowPrimary :""Yes""</ADD><ADD> SET:TNETSAShowHighestAmt :""Yes""</ADD><ADD> SET:TNETSAShowAverage :""Yes""</ADD><ADD> SET:TNETSAShowCount :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ElseIf Rb_Custom.Checked = True Then
                ' The period is written as day/month/year from the raw integer parts with no zero
                ' padding, so day 5 of month 3 becomes 5/3 followed by the year.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>TNetSA RelativeSizeFactor</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA RelativeSizeFactor"" ISMODIFY=""Yes""><ADD> SET:TNETSAShowParent :""Yes""</ADD><ADD> SET:TNETSAShowPrimary :""Yes""</ADD><ADD> SET:TNETSAShowHighestAmt :""Yes""</ADD><ADD> SET:TNETSAShowAverage :""Yes""</ADD><ADD> SET:TNETSAShowCount :""Yes""</ADD><ADD> SET: SVFROMDATE :" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</ADD><ADD> SET: SVTODATE :" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            End If
            Try
                ' The request text is saved in gReSecFld, which is copied into the activity log
                ' field ALgReSecFld further down.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
            Catch ex As Exception
            End Try
            sResponse = Nothing
            ' A Nothing result takes the "not opened" branch below. The Replace on the next line
            ' would throw on Nothing, and that exception is swallowed so the check can still run.
            sResponse = GlobalVariable1.Response_TallyRequest()
            Try
                ' Every question mark is removed from the reply before any XML parsing.
                sResponse = sResponse.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Try
                ' A Nothing reply ends the progress bar, restores Excel settings and closes the
                ' form before any grid or sheet work starts.
                If sResponse = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True '17953
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Me.Close()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any unexpected failure during the request stage is reported with the same "not
            ' opened" message, then Excel settings are restored and the form closes.
            GlobalVariable1.EndProgressBar()  '17953
            Globals.ThisAddIn.Application.ScreenUpdating = True '17953
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) '11484, 17953
            Me.Close()
            Exit Sub

        End Try

        Try
            GlobalVariable1.HttpReplace()
        Catch ex As Exception
        End Try
        ' The first progress bar ends here, and a second one is started with STartProgressBar once
        ' the reply is known to be non-empty.
        GlobalVariable1.EndProgressBar()

        Try
            Dim results As String = sResponse
            ' Each `</SAACCNAME>` closing tag is removed. The next block adds one back after each
            ' `</TNETSARSFVALUE>`, so every account element closes right after its value. For
            ' example, `<SAACCNAME>…</SAACCNAME><TNETSARSFVALUE>9</TNETSARSFVALUE>` becomes
            ' `<SAACCNAME>…<TNETSARSFVALUE>9</TNETSARSFVALUE></SAACCNAME>`, which lets the
            ' SelectSingleNode calls below find the value as a child.
            Dim rgx As Regex = New Regex("</SAACCNAME>", RegexOptions.Compiled)
            Dim result As String = rgx.Replace(results, "")
            sResponse = result
        Catch ex As Exception
        End Try

        Try
            Dim results_1 As String = sResponse
            ' The patterns are literal tags with no regex metacharacters. On a Nothing reply,
            ' Replace throws and the Catch leaves sResponse unchanged.
            Dim regex_1 As Regex = New Regex("</TNETSARSFVALUE>", RegexOptions.Compiled)
            Dim result_1 As String = regex_1.Replace(results_1, "</TNETSARSFVALUE></SAACCNAME>")
            sResponse = result_1
        Catch ex As Exception
        End Try

        '---------------------------Ticket #19687
        If sResponse = Nothing Then
            ' With no reply, only the progress bar is stopped, and control falls through to
            ' restore Excel settings at the end of the method.
            GlobalVariable1.EndProgressBar()
        Else
            Try
                ' ChrW(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before loading.
                sResponse = sResponse.Replace(ChrW(5), " ") 'Ticket #11484
            Catch ex As Exception
            End Try
            GlobalVariable1.STartProgressBar()

            Try
                Dim xmlMap As New System.Xml.XmlDocument
                Try
                    ' If the reply cannot be parsed directly, the fallback calls GetNewXMLFile
                    ' with the reply and then loads test_Db.XML under pfFolderPath. That file is
                    ' deleted later after success and in the Catch below on failure.
                    xmlMap.Load(New StringReader(sResponse))
                Catch ex As Exception
                    GetNewXMLFile(sResponse)  'Ticket #11484
                    xmlMap.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim xNOde As XmlNodeList

                ' The absolute path returns the root element only when it is named ENVELOPE. Any
                ' other root gives an empty list, so no rows are added.
                xNOde = xmlMap.DocumentElement.SelectNodes("/ENVELOPE")
                Dim on_val As String = ""
                Dim or_val As String = ""
                Dim pt_val As String = ""
                Dim qt_val As String = ""
                Dim rb_val As String = ""
                Dim rm_val As String = ""
                Dim sh_val As String = ""


                For Each envNode As XmlNode In xNOde
                    Dim cunt As Integer = 0
                    ' Only direct SAACCNAME children of the envelope are read, after the tag
                    ' rewrite above.
                    Dim xnod As XmlNodeList = envNode.SelectNodes("SAACCNAME")
                    For Each lNode As XmlNode In xnod
                        ' The values are reset for each account, so a missing child gives an empty
                        ' cell rather than the previous account's value. SelectSingleNode returns
                        ' Nothing for a missing child, and the InnerText access then throws into
                        ' the empty Catch.
                        on_val = ""
                        or_val = ""
                        pt_val = ""
                        qt_val = ""
                        rb_val = ""
                        rm_val = ""
                        sh_val = ""
                        Try
                            on_val = lNode.SelectSingleNode("SADISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            or_val = lNode.SelectSingleNode("TNETSARSFPRIMARY").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            pt_val = lNode.SelectSingleNode("TNETSARSFPARENT").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            qt_val = lNode.SelectSingleNode("TNETSARSFHIGHESTAMOUNT").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            rb_val = lNode.SelectSingleNode("TNETSARSFAVGAMOUNT").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            rm_val = lNode.SelectSingleNode("TNETSARSFCOUNT").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            sh_val = lNode.SelectSingleNode("TNETSARSFVALUE").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' Grid columns 0 to 6 receive display name, primary, parent, highest
                            ' amount, average amount, count and value, in that order. Later column
                            ' letters (D highest, E average, F count, G value) depend on this
                            ' order. A row that fails here is skipped silently.
                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = on_val
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = or_val
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = pt_val
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = qt_val
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = rb_val
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = rm_val
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = sh_val
                        Catch ex As Exception
                        End Try
                        ' Counts the accounts added from this envelope.
                        cunt = cunt + 1
                    Next
                Next

            Catch ex As Exception
                ' On a parse failure the user sees the exception message, Excel settings are
                ' restored, and the temporary XML file is removed. The form is left open.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Try
                    If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                        System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                    End If
                Catch ex2 As Exception
                End Try
                Exit Sub
            End Try
            '---------- To Remove '-' in value
            Try
                ' Columns 4 and 5 (average and count) are reduced to digits and dots. For example,
                ' "-1,234.50 Dr" loses the minus first, then the comma, space, D and r, leaving
                ' "1234.50". Column 5 gets no separate minus removal, but the character filter
                ' drops minus signs anyway.
                For row = 0 To DGV_Display.Rows.Count - 1
                    If DGV_Display.Rows(row).Cells(4).Value IsNot Nothing Then
                        DGV_Display.Rows(row).Cells(4).Value = DGV_Display.Rows(row).Cells(4).Value.ToString.Replace("-", "")
                        ' `str <> Nothing` is also False for an empty string, because VB compares
                        ' a Nothing string as "". For Each walks the original text while Replace
                        ' removes every copy of a rejected character at once.
                        Dim str As String = DGV_Display.Rows(row).Cells(4).Value
                        If str <> Nothing Then
                            For Each c As Char In str
                                If c = "." OrElse c = "0"c OrElse c = "1"c OrElse c = "2"c OrElse c = "3"c OrElse c = "4"c OrElse c = "5"c OrElse c = "6"c OrElse c = "7"c OrElse c = "8"c OrElse c = "9"c Then
                                Else
                                    str = str.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_Display.Rows(row).Cells(4).Value = str
                    End If
                    If DGV_Display.Rows(row).Cells(5).Value IsNot Nothing Then
                        Dim str As String = DGV_Display.Rows(row).Cells(5).Value
                        If str <> Nothing Then
                            For Each c As Char In str
                                If c = "." OrElse c = "0"c OrElse c = "1"c OrElse c = "2"c OrElse c = "3"c OrElse c = "4"c OrElse c = "5"c OrElse c = "6"c OrElse c = "7"c OrElse c = "8"c OrElse c = "9"c Then
                                Else
                                    str = str.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_Display.Rows(row).Cells(5).Value = str
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Right alignment is applied only to the two cleaned columns.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is the key passed to ListOfSheetNames below when the new sheet is named.
            GlobalVariable1.GFName = "RSF"
            Try
                GlobalVariable1.GetCompanyName()
            Catch ex As Exception
            End Try
            ' The activity log fields are filled before TCAAT_AddTo_Table(1) is called. Each Excel
            ' read is guarded, so a missing workbook or sheet leaves that field as it was instead
            ' of stopping the export.
            GlobalVariable1.ALgReActualFuncName = "RSF"  'Ticket #11666
            GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
            GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
            Try
                GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            GlobalVariable1.ALgReintFld = "Relative Size Factor" 'Ticket #11666
            GlobalVariable1.TCAAT_AddTo_Table(1) 'Ticket #11666

            '---------Copy DGV_Contents To EXCEL


            If DGV_Display.RowCount = 0 Then
                Dim newWorksheet As Object
                ' Worksheets.Add makes the new sheet the active one, which is why every later
                ' ActiveSheet call targets the new sheet.
                newWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Worksheet As String = Nothing
                Worksheet = GlobalVariable1.GFName

                Dim SheetNo As String
                Try
                    SheetNo = GlobalVariable1.ListOfSheetNames(Worksheet)
                    ' If ListOfSheetNames fails, the sheet keeps Excel's default name. Org_ShtName
                    ' records the actual name either way, because the sort below looks the sheet
                    ' up by that name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetNo
                Catch ex As Exception
                End Try
                Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Else

                Dim newWorksheet As Object
                newWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Worksheet As String = Nothing
                Worksheet = GlobalVariable1.GFName
                Dim SheetNo As String
                Try
                    SheetNo = GlobalVariable1.ListOfSheetNames(Worksheet)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetNo
                Catch ex As Exception
                End Try
                Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                For k As Integer = 0 To DGV_Display.Columns.Count - 1
                    ' Row 1 gets the grid header texts, which is why the pasted data starts at row
                    ' 2.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = DGV_Display.Columns(k).HeaderText.ToString
                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim obj3 As Object = Missing.Value
                xlSheet.Range("A1", obj3).EntireRow.Font.Bold = True

                ' The rows are copied as tab-separated Unicode text through the system clipboard,
                ' which replaces whatever the user had there; the clipboard is cleared after
                ' pasting. The target range spans the grid's size. For example, 7 columns and 10
                ' rows give A2:G11.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim rowsHTML As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(rowsHTML, TextDataFormat.UnicodeText)
                xlSheet.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), obj3).Select()
                xlSheet.Paste()
                Clipboard.Clear()
                ' xlSheet is released here, so the code below goes through ActiveSheet again.
                releaseObject1(xlSheet)
                '----------------Tab Color

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                ' Columns are auto-fitted here and again below after the header row is centred and
                ' bolded.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                '--------------- Wraping text
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Each used column wider than 80 is capped at 80 and its text is wrapped, so long
                ' names do not make the sheet too wide.
                For t As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, t + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, t + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, t + 1).select()
                Next

                ' Column A is left-aligned and column F (count) right-aligned.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception
                End Try
            End If

            Try
                ' The Comma style is applied to highest and average amounts (D:E) and to value
                ' (G). This runs in the empty-sheet branch as well.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            GlobalVariable1.EndProgressBar()
            '------------------ To delete XML file after process done Ticket #11666

            Try
                ' The temporary file from the parsing fallback is removed once the sheet is built.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            'Ticket #17619
            'While we load data from XML FILE Ticket #19687
            Try
                ' Minus signs left in the amount and value columns are removed from the sheet
                ' itself, which also covers values read through the file fallback.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'Ticket #17619
            Catch ex As Exception
            End Try
            Try
                ' The autofilter must exist, because the sort below goes through the sheet's
                ' AutoFilter.Sort. Without it that call fails and the sort is skipped by its
                ' Catch.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            ' FreezeHeaderRow is not guarded, so an exception here leaves the method before Excel
            ' settings are restored.
            GlobalVariable1.FreezeHeaderRow()
            Try
                ' If the first five cells of row 2 are all empty, the whole sheet is cleared and a
                ' single "No Records Found" message is written.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Dim nCount As Integer
            ' nCount includes the header row. For example, 10 data rows give 11, so the sort key
            ' and fill ranges run from row 2 to row 11.
            nCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:G" & nCount & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Activate()

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Clear()
                ' Rows are sorted by column G, the account value, from highest to lowest, and row
                ' 1 is treated as the header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & nCount & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)

                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort

                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlTopToBottom
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                ' A new column E is inserted, so average, count and value move to F, G and H. The
                ' formula divides column D (highest amount) by column H (value) and rounds to 2
                ' places. For example, 500 and 2000 give 0.25. A zero or empty value gives
                ' #DIV/0!, which is kept as a value.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "2nd_HighestValue"
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=ROUND((RC[-1]/RC[3]),2)"
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                Try
                    ' AutoFill onto E2:E2 fails when there is only one data row. The inner Catch
                    ' lets the conversion to values still run.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & nCount & ""))
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & nCount & "").Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                ' Pasting values over the formulas fixes the ratios, so the later column moves do
                ' not change them.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                ' Two cut-and-insert moves reorder the columns. Count in G moves before D, then
                ' average (now in G) moves before E. The final order is name, primary, parent,
                ' count, average, highest, ratio, value.
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)

                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Me.Close is called before and after Excel settings are restored. The settings are
            ' restored again after the If, which also covers the empty-reply path.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
#End Region
End Class
