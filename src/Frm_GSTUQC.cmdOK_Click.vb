' Builds a Tally export request for the GST UQC Setup report from the form's choices, fetches the
' response, renames three response tags, parses the result and fills DGV_Display with one row per
' unit entry. The grid rows are then copied to a new worksheet inserted after the active one,
' named from GFName and given a bold frozen header, capped column widths and an autofilter. Shared
' globals carry data between the steps: RequestXML and gReSecFld hold the request, GFName picks
' the sheet name and the activity-log function name, and the ALg and ActivityLog fields feed
' TCAAT_AddTo_Table. Screen updating and alerts are switched off first and restored on each return
' path of the handler.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32

Partial Public Class Frm_GSTUQC
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole report on a click: validate the dates, request, transform, parse, log, then
    ''' export to Excel. Early returns for a bad date range, a failed request, an empty response or
    ''' a parse failure leave the form open; only the normal path and the outermost catch reach
    ''' Me.Close.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            STartProgressBar()

            ' Only the date parts are compared, so equal start and end days pass; the check runs
            ' for both sources even though only the Custom request sends the dates.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Dim Myrequest As String = Nothing
            RequestXML = Nothing
            Dim ShowAll As String = Nothing
            Dim ExplodeFlag As String = Nothing

            ' If neither radio button of a pair is checked the flag stays Nothing, and the
            ' concatenation below then inserts an empty value into the SET line.
            If Rb_Details.Checked = True Then
                ExplodeFlag = "Yes"
            ElseIf Rb_Summary.Checked = True Then
                ExplodeFlag = "No"
            End If

            If Rb_ShowAll.Checked = True Then
                ShowAll = "Yes"
            ElseIf Rb_ShowUnmapped.Checked = True Then
                ShowAll = "No"
            End If

            Try
                ' The gateway request leaves the period to Tally and sends only ExplodeFlag and
                ' SVShowAll; the Custom request adds SVFROMDATE and SVTODATE. If neither source is
                ' checked, RequestXML stays Nothing.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST UQC Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST UQC Setup"" ISMODIFY=""Yes""><ADD> SET  : ExplodeFlag : " & ExplodeFlag & " </ADD><ADD> SET : SVShowAll : " & ShowAll & " </ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are built day/month/year from the numeric parts without zero padding,
                    ' so day 5 of month 4 gives 5/4/ followed by the year, wrapped in double
                    ' quotes inside the SET line.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST UQC Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST UQC Setup"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET  : ExplodeFlag : " & ExplodeFlag & " </ADD><ADD> SET : SVShowAll : " & ShowAll & " </ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If

                Try

                    ' Keeps the request text for the activity log, which copies it into
                    ' ALgReSecFld later.
                    gReSecFld = RequestXML

                Catch ex As Exception

                End Try

                Myrequest = Nothing
                ' The response replaces Myrequest; a Nothing result makes the Replace below throw,
                ' the empty catch swallows that, and the empty check further down then ends the
                ' run.
                Myrequest = Response_TallyRequest()

                Try
                    ' Strips every question mark from the response, including any inside data
                    ' values, before the tag renames and parsing.
                    Myrequest = Myrequest.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' The six renames map the response tags onto the names the parser looks for:
                ' GSTUQCSTOCKNAME becomes GSTUQCSETUPSYMBOL, BASEUNITS becomes
                ' GSTUQCSETUPFORMALNAME and GSTUQCSTKALTUNIT becomes GSTREPUOM. The patterns hold
                ' no regex metacharacters, so each acts as a literal replace of every occurrence,
                ' with opening and closing tags done separately. They must run before parsing,
                ' since SelectNodes uses only the new names.
                Try
                    Dim input As String = Myrequest
                    Const pattern As String = "<GSTUQCSTOCKNAME>"
                    Const replacement As String = "<GSTUQCSETUPSYMBOL>"
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    Myrequest = result
                Catch ex As Exception

                End Try


                Try
                    Dim input As String = Myrequest
                    Const pattern As String = "</GSTUQCSTOCKNAME>"
                    Const replacement As String = "</GSTUQCSETUPSYMBOL>"
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    Myrequest = result
                Catch ex As Exception

                End Try


                Try
                    Dim input As String = Myrequest
                    Const pattern As String = "<BASEUNITS>"
                    Const replacement As String = "<GSTUQCSETUPFORMALNAME>"
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    Myrequest = result
                Catch ex As Exception

                End Try


                Try
                    Dim input As String = Myrequest
                    Const pattern As String = "</BASEUNITS>"
                    Const replacement As String = "</GSTUQCSETUPFORMALNAME>"
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    Myrequest = result
                Catch ex As Exception

                End Try

                Try
                    Dim input As String = Myrequest
                    Const pattern As String = "<GSTUQCSTKALTUNIT>"
                    Const replacement As String = "<GSTREPUOM>"
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    Myrequest = result
                Catch ex As Exception

                End Try


                Try
                    Dim input As String = Myrequest
                    Const pattern As String = "</GSTUQCSTKALTUNIT>"
                    Const replacement As String = "</GSTREPUOM>"
                    Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(input, replacement)
                    Myrequest = result
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' Mainly reached when Response_TallyRequest throws, since the steps after it
                ' swallow their own errors.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            '--------------------------End---------------------------------------

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic a String compared with = Nothing is also true for an empty string,
            ' so both a missing and an empty response end the run here without a message.
            If Myrequest = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim input As String = Myrequest
                ' Encoded line breaks and &quot; entities are removed before parsing, so double
                ' quotes inside values are lost too.
                Const pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Const replacement As String = ""
                Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                Myrequest = result
            Catch ex As Exception

            End Try

            Try
                Dim xmldoc As XmlDocument = New XmlDocument()

                Try
                    ' If the text does not parse, GetNewXMLFile is given the response and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead; that same
                    ' file is deleted near the end. A failure of this fallback goes to the catch
                    ' below, which shows the message and returns.
                    xmldoc.Load(New StringReader(Myrequest))
                Catch ex As Exception
                    GetNewXMLFile(Myrequest)
                    xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim envelopeNodes As XmlNodeList
                ' The absolute path /ENVELOPE matches only a root element named ENVELOPE, so this
                ' yields zero or one node; the three lists below are read from its direct
                ' children.
                envelopeNodes = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each xn As XmlNode In envelopeNodes
                    ' Each list is gathered separately, so rows are joined by position: the nth
                    ' symbol, formal name and reporting unit are taken to belong together.
                    Dim versionXN As XmlNodeList = xn.SelectNodes("GSTUQCSETUPSYMBOL")
                    Dim versioninnerText As String = Nothing
                    Dim versionArrList As ArrayList = New ArrayList

                    For Each xn2 As XmlNode In versionXN

                        Try
                            versioninnerText = xn2.InnerText
                            versionArrList.Add(versioninnerText)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim modeXN As XmlNodeList = xn.SelectNodes("GSTUQCSETUPFORMALNAME")
                    Dim modeinnerText As String = Nothing
                    Dim modeArrList As ArrayList = New ArrayList

                    For Each xn2 As XmlNode In modeXN

                        Try
                            modeinnerText = xn2.InnerText
                            modeArrList.Add(modeinnerText)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim GSTREPUOMXN As XmlNodeList = xn.SelectNodes("GSTREPUOM")
                    Dim GSTREPUOMText As String = Nothing
                    Dim GSTREPUOMArrList As ArrayList = New ArrayList

                    For Each xn2 As XmlNode In GSTREPUOMXN

                        Try
                            GSTREPUOMText = xn2.InnerText
                            GSTREPUOMArrList.Add(GSTREPUOMText)
                        Catch ex As Exception

                        End Try

                    Next

                    ' Row count follows the formal-name list. If another list is shorter,
                    ' ArrayList.Item throws for the missing index and the empty catch leaves that
                    ' cell blank; for example 5 formal names and 4 symbols give 5 rows with the
                    ' last symbol cell empty. Symbols or units beyond that count are not shown.
                    For cnt As Integer = 0 To modeXN.Count - 1
                        DGV_Display.Rows.Add()

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = versionArrList.Item(cnt)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = modeArrList.Item(cnt)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = GSTREPUOMArrList.Item(cnt)
                        Catch ex As Exception

                        End Try

                    Next

                Next

                Try
                    ' GFName is set from the two radio pairs: Details or Summary combined with
                    ' Show All or Unmapped gives one of four names. With neither of a pair checked
                    ' it keeps its earlier value, which then names both the log entry and the
                    ' sheet.
                    If Rb_Details.Checked = True And Rb_ShowAll.Checked = True Then
                        GFName = "GSTUQC_All_Det"
                    ElseIf Rb_Details.Checked = True And Rb_ShowUnmapped.Checked = True Then
                        GFName = "GSTUQC_Unmapped_Det"
                    ElseIf Rb_Summary.Checked = True And Rb_ShowAll.Checked = True Then
                        GFName = "GSTUQC_All_Sum"
                    ElseIf Rb_Summary.Checked = True And Rb_ShowUnmapped.Checked = True Then
                        GFName = "GSTUQC_Unmapped_Sum"
                    End If

                Catch ex As Exception

                End Try


            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            '------------------------------------ACTIVITY LOG ENTRY CALL --------------------------------------
            Try
                ' Logging failures, including any in TCAAT_AddTo_Table, are swallowed so the
                ' export still runs.
                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try

                ' The ALg fields and the workbook, sheet and path names are set before
                ' TCAAT_AddTo_Table(1) reads the log entry from them; they describe the workbook
                ' active before the report sheet is added.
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
            '------------------------------------------End------------------------------------------------------

            Dim WorkSheetname As String = Nothing
            ' With an empty grid no sheet is added, and the later steps guarded by the same check
            ' are skipped too.
            If DGV_Display.RowCount() = 0 Then
            Else
                ' The Before argument is omitted and the active sheet is passed as After, so the
                ' new sheet goes right after it and becomes the active sheet that every following
                ' ActiveSheet call uses.
                Dim thisSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim DataGridName As String = GFName

                Try
                    ' If the name from ListOfSheetNames is rejected, for example because a sheet
                    ' already has it, the current millisecond (0 to 999) is appended; a second
                    ' failure is not caught here and goes to the outer catch.
                    Dim NewSheetName As String = ListOfSheetNames(DataGridName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetName
                Catch ex As Exception
                    Dim NewSheetName As String = ListOfSheetNames(DataGridName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = NewSheetName & Now.Millisecond
                End Try



                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 gets the grid's header texts and the data starts at row 2, which is why
                ' the copy below leaves headers out.
                For i As Integer = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString()
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value

                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    ' Selecting all cells and reading the clipboard content as Unicode text gives
                    ' tab-separated columns and line-separated rows, which Paste splits back into
                    ' cells. The user's clipboard is overwritten and then cleared.
                    Dim NewClipBoard As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(NewClipBoard, TextDataFormat.UnicodeText)

                    ' The target ends at row RowCount + 1 because row 1 holds headers; 10 grid
                    ' rows fill rows 2 to 11.
                    .Range("A2:" + ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With

                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' Columns are autofitted here and again after the header is centred and bolded, so
                ' the final widths reflect the formatted header.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Selecting row 2 before FreezePanes freezes everything above it, keeping the
                ' header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Any column that autofit made wider than 80 is capped at 80 with wrap text on, so
                ' long values wrap instead of widening the sheet.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True

                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select

                Next

            End If

            ' Runs even with an empty grid, then selecting A1 on the sheet that was active when
            ' the form opened.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                If DGV_Display.RowCount() = 0 Then Exit Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            EndProgressBar()

            'Deletng the Temp XML file generated while exporting from Tally'
            Try
                ' Removes the fallback file from the parse step, whether or not this run created
                ' it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            'End'

            'AUTOFILTER'
            Try
                If DGV_Display.RowCount() = 0 Then Exit Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on the single selected cell A1 applies to the contiguous region
                ' around it, that is the header and the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            'End'

            Try
                If DGV_Display.RowCount() = 0 Then Exit Try
                ' Called only when rows were exported, with the new report sheet active.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' On a newly added report sheet, if columns A to E in row 2 are all empty, the
                ' sheet contents are cleared and only a no-records message is left in A1.
                If DGV_Display.RowCount() = 0 Then Exit Try
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' A1:XFD1048576 spans the full grid of a current Excel worksheet;
                    ' ClearContents removes values but keeps formatting.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Catches anything the inner handlers let through, such as a failed second rename or
            ' paste, shows its message and still falls through to Me.Close.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        ' Closing here also follows the outer catch; the repeated restore of ScreenUpdating and
        ' DisplayAlerts covers both the normal and the failure path.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True


    End Sub


End Class
