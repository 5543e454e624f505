' Builds a party GSTIN listing: it sends an XML export request for the ledger report named in the
' envelope, parses the XML reply, fills DGV_Display with one row per ledger, then pastes the grid
' into a new sheet of the active workbook and formats it. There are three entry points. PartyGSTIN
' and Master_PartyGSTIN are public and run without the OK button, while cmdOK_Click uses the
' form's mode, dates and address choice. Each one sets the shared RequestXML before calling
' Response_TallyRequest and strips entity references from the reply. If the reply won't parse,
' each falls back to a filtered temporary file from GetNewXMLFile, and that file is deleted once
' the sheet is built. PartyGSTIN stores its request in gReSecFld, which Master_PartyGSTIN later
' resends as is.
Imports System.Xml
Imports excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports WINCER_CommonClass
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
''' <summary>
''' DGV_Display is the staging table between parsing and the worksheet: every entry point adds rows
''' to it and then pastes its full content, so the grid's column order fixes the column order of the
''' sheet.
''' </summary>
Public Class Frm_PartyGSTIN
    ''' <summary>
    ''' Presets the two date pickers to a financial year running from 1 April to 31 March; any error
    ''' is swallowed and the pickers keep their designer values.
    ''' </summary>
    Private Sub Frm_PartyGSTIN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim tYear As Integer
            ' Months January to June still count toward the year ending in the coming or current
            ' March. In month 5 of year Y, tYear is Y and the range is 1 April Y-1 to 31 March Y;
            ' in month 8 of year Y, tYear is Y+1 and the range is 1 April Y to 31 March Y+1.
            If Date.Today.Month < 7 Then
                tYear = Date.Today.Year
            Else
                tYear = Date.Today.Year + 1
            End If
            Dim dtFrom As Date = New Date(tYear - 1, 4, 1)
            Dim dtTo As Date = New Date(tYear, 3, 31)
            Dtp_StartDate.Value = dtFrom
            Dtp_EndDate.Value = dtTo
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs the export with address output forced to Yes and no date range. Each record is wrapped
    ''' in a TITLE element so its fields can be read together. Unlike cmdOK_Click, it writes an
    ''' activity-log entry, creates a sheet even when no rows were found, and adds an AutoFilter to
    ''' the result.
    ''' </summary>
    Public Sub PartyGSTIN()

        ' Turned off so the many select and format calls below don't redraw the workbook each
        ' time; DisplayAlerts off keeps Excel prompts from pausing the run.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()

            Dim TallyResponse As String = Nothing

            ' RequestXML is shared state, not an argument, so it must hold the finished envelope
            ' before Response_TallyRequest is called.
            RequestXML = Nothing
            Try
                ' The header names the report and asks for XML output. The TDL block modifies that
                ' report by adding GSTShowPartyAddress set to Yes. No SVFROMDATE or SVTODATE is
                ' set here, unlike the custom mode of cmdOK_Click.
                RequestXML = "<ENVELOPE>" _
                    & "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Multi Ledger for GSTParty</ID></HEADER>" _
                    & "<BODY>" _
                    & "<DESC>" _
                    & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" _
                    & "<TDL><TDLMESSAGE><REPORT NAME=""Multi Ledger for GSTParty"" ISMODIFY=""Yes"">" _
                    & "<ADD> SET: GSTShowPartyAddress : """ & "Yes" & """</ADD>" _
                    & "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ' Keeps the exact request text: Master_PartyGSTIN resends gReSecFld as its
                ' request, and the activity-log block below copies it into ALgReSecFld.
                gReSecFld = RequestXML
                TallyResponse = Nothing
                TallyResponse = Response_TallyRequest()

                Try
                    ' Removes every question mark in the reply, including any inside ledger names
                    ' or addresses. If the reply is Nothing, the NullReferenceException is
                    ' swallowed and the Nothing check further down ends the run.
                    TallyResponse = TallyResponse.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' An empty ENVELOPE pair means the report returned no ledger data, so the user
                    ' gets a setup message and the method returns before any sheet is made.
                    If TallyResponse.Contains("<ENVELOPE></ENVELOPE>") Then
                        MessageBox.Show("Please open tally and type D->O->G->U and set Name of Group and Ledgers as All Items, Then perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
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
            Try
                ' Puts an opening TITLE before every serial-number tag, and the next step puts a
                ' closing TITLE after every GSTIN tag. Together they turn each record from
                ' MULTILEDSLNO through PARTYGSTIN into one TITLE element. This needs each record
                ' to start with MULTILEDSLNO and end with PARTYGSTIN; a record missing either tag
                ' leaves unbalanced TITLE tags, both loads below fail, and the outer Catch shows
                ' the parse error.
                Dim RegexObj3 As Regex = New Regex("<MULTILEDSLNO>", RegexOptions.Compiled)
                TallyResponse = RegexObj3.Replace(TallyResponse, "<TITLE><MULTILEDSLNO>")
            Catch ex As Exception

            End Try
            Try
                Dim RegexObj3 As Regex = New Regex("</PARTYGSTIN>", RegexOptions.Compiled)
                TallyResponse = RegexObj3.Replace(TallyResponse, "</PARTYGSTIN></TITLE>")
            Catch ex As Exception

            End Try
            ' In VB, comparing a String with Nothing treats Nothing as an empty string, so both a
            ' null reply and an empty one stop here.
            If TallyResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim htmlData As String = TallyResponse
                ' The character references for line breaks and for quotes are removed before
                ' parsing. A multi-line address is therefore joined with no separator, so
                ' "Line1&#13;&#10;Line2" becomes "Line1Line2".
                Dim RegexObj As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim cdataXML As String = RegexObj.Replace(htmlData, "")
                TallyResponse = cdataXML
            Catch ex As Exception
            End Try

            Try
                Dim xmldoc As XmlDocument
                Dim xmlnode As XmlNodeList
                Dim i As Integer

                xmldoc = New XmlDocument
                ' Parses the reply from memory first. If that throws, GetNewXMLFile writes a copy
                ' without the UDF lines to test_Db.XML under pfFolderPath, and that file is loaded
                ' instead. A failure there goes to the enclosing Catch, which shows the message
                ' and leaves.
                Try
                    xmldoc.Load(New StringReader(TallyResponse))
                Catch ex As Exception
                    GetNewXMLFile(TallyResponse)
                    xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path /ENVELOPE matches only a document root named ENVELOPE; any
                ' other root gives an empty list and no grid rows.
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                ' These hold the current record's fields and are declared outside the loop. When a
                ' tag is missing, SelectSingleNode returns Nothing, the InnerText access throws,
                ' and the Catch swallows it, so that field keeps the previous record's value.
                Dim Multi_sl_NO As String = ""
                Dim multi_Led_name As String = ""
                Dim multi_Led_Add As String = ""
                Dim multi_Led_Country As String = ""
                Dim multi_Led_state As String = ""
                Dim multi_Led_PAN As String = ""
                Dim multi_Led_GSTIN As String = ""

                For Each SingleNode As XmlNode In xmlnode
                    i = 0
                    ' Only direct TITLE children of ENVELOPE are read, which is why the TITLE
                    ' wrapping above has to run before parsing.
                    Dim xNodelist As XmlNodeList = SingleNode.SelectNodes("TITLE")


                    For Each Node_UC As XmlNode In xNodelist
                        Try
                            Multi_sl_NO = Node_UC.SelectSingleNode("MULTILEDSLNO").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            multi_Led_name = Node_UC.SelectSingleNode("MULTILEDLEDNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            multi_Led_Add = Node_UC.SelectSingleNode("MULTILEDADDRESS").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            multi_Led_Country = Node_UC.SelectSingleNode("COUNTRYNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            multi_Led_state = Node_UC.SelectSingleNode("LEDSTATENAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' The registration-type tag is read into multi_Led_PAN and ends up in
                            ' grid column 5.
                            multi_Led_PAN = Node_UC.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            multi_Led_GSTIN = Node_UC.SelectSingleNode("PARTYGSTIN").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' Writes the seven values into columns 0 to 6 of the row just added.
                            ' The grid needs at least seven columns; a failure part way is
                            ' swallowed and leaves the row partly filled.
                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Multi_sl_NO
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = multi_Led_name
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = multi_Led_Add
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = multi_Led_Country
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = multi_Led_state
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = multi_Led_PAN
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = multi_Led_GSTIN
                        Catch ex As Exception
                        End Try

                        i = i + 1
                    Next

                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' GFName is the base passed to ListOfSheetNames for the new sheet, and it is also
            ' copied into ALgReActualFuncName for the activity log.
            GFName = "Party_GSTIN"
            Dim SheetName As String = Nothing

            Try
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try

                ' The log fields are filled before TCAAT_AddTo_Table(1) is called. Each workbook
                ' property read has its own Try, so a missing workbook leaves that shared field as
                ' it was instead of skipping the log call.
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
            ' With no grid rows, the sheet is still added and named but left blank. The row-2
            ' check near the end then writes the no-records message into it.
            If DGV_Display.RowCount = 0 Then
                ' Adds a worksheet after the active one. Excel activates the new sheet, so every
                ' later ActiveSheet call in this method targets it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SholistName As String = GFName
                Try
                    ' If the name from ListOfSheetNames can't be assigned, the same name is tried
                    ' again with the current millisecond (0 to 999) appended. A second failure
                    ' reaches the outer Catch.
                    Dim FFSD As String = ListOfSheetNames(SholistName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FFSD
                Catch ex As Exception
                    Dim FFSD As String = ListOfSheetNames(SholistName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FFSD & Now.Millisecond
                End Try
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim SholistName As String = GFName
                Try
                    Dim FFSD As String = ListOfSheetNames(SholistName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FFSD
                Catch ex As Exception
                    Dim FFSD As String = ListOfSheetNames(SholistName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FFSD & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' Row 1 is filled from the grid's HeaderText values, one cell per grid column, in
                ' column order.
                For i = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Copies only the data rows, as tab-separated Unicode text without headers,
                    ' and pastes them from A2 in one call instead of one interop call per cell.
                    ' The target range ends at row RowCount + 1 because row 1 holds the headers,
                    ' so 10 grid rows end at row 11. This overwrites whatever the user had on the
                    ' clipboard, and Clear then empties it.
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    Dim tabTxt As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tabTxt, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' Releases the worksheet wrapper held in xlWorkSheet; the formatting below reaches
                ' the sheet through ActiveSheet, not through this variable.
                releaseObject1(xlWorkSheet)
                With Globals.ThisAddIn.Application.ActiveSheet.Tab
                    .ColorIndex = 33

                End With
                ' Autofit runs before the width cap further down, so the cap sees widths that
                ' match the pasted content.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With


                With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                With Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow
                    .FreezePanes = True
                End With


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Caps every used column at width 80 and turns on wrapping for the capped ones, so
                ' long text wraps instead of widening the column. A column autofitted to 120
                ' becomes 80 and wraps; one at 40 is left alone.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next

            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try

                ' Column A holds the serial numbers and is right-aligned here, overriding the left
                ' alignment set during formatting. This runs in the empty-grid branch too.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex4 As Exception

            End Try
            Try

                ' The header row is centred again; this also applies in the empty-grid branch.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex4 As Exception
            End Try

            EndProgressBar()
            Try
                ' The temporary file from GetNewXMLFile is removed whether or not the fallback
                ' load was used.
                If (File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try

                ' AutoFilter on A1 covers the contiguous region around it and adds filter buttons
                ' to the header row.
                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' The sheet counts as empty when cells A2 to E2 are all blank. Every cell is then
                ' cleared and only the message in A1 remains. Values only in F2 or G2 would still
                ' count as empty.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes before screen updating and alerts come back. The steps after End Try
            ' repeat them, so they also run after the outer Catch.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any error not handled inside the steps ends up here. The progress bar is stopped and
            ' the message is shown, but the sheet built so far stays in the workbook.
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
    ''' <summary>
    ''' Runs the export with the form's options. Gateway mode sends only the address flag, while
    ''' custom mode also sends the chosen date range. Fields are collected as separate lists of
    ''' same-named tags and then joined by position. An empty result shows a message instead of
    ''' creating a sheet, and after pasting, the Address column is deleted when the address check
    ''' box is clear.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()

            ' Compares dates only, ignoring time, so equal dates pass. The check runs in both
            ' modes, although only custom mode sends the dates.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim TallyResponse As String = Nothing

            RequestXML = Nothing

            ' The same Yes or No choice also decides, after pasting, whether the Address column is
            ' deleted.
            Dim ShowPartyAddress As String = Nothing
            If Chk_PartyAddr.Checked = True Then
                ShowPartyAddress = "Yes"
            ElseIf Chk_PartyAddr.Checked = False Then
                ShowPartyAddress = "No"
            End If

            Try
                ' If neither radio button is checked, RequestXML stays Nothing when the request is
                ' made.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE>" _
                   & "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Multi Ledger for GSTParty</ID></HEADER>" _
                      & "<BODY>" _
                      & "<DESC>" _
                      & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" _
                      & "<TDL><TDLMESSAGE><REPORT NAME=""Multi Ledger for GSTParty"" ISMODIFY=""Yes"">" _
                      & "<ADD> SET: GSTShowPartyAddress : " & ShowPartyAddress & "</ADD>" _
                      & "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are sent as day/month/year without zero padding, so the first of April
                    ' of year Y goes out as 1/4/Y.
                    RequestXML = "<ENVELOPE>" _
                   & "<HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Multi Ledger for GSTParty</ID></HEADER>" _
                      & "<BODY>" _
                      & "<DESC>" _
                      & "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" _
                      & "<TDL><TDLMESSAGE><REPORT NAME=""Multi Ledger for GSTParty"" ISMODIFY=""Yes"">" _
                      & "<ADD> SET: SVFROMDATE :" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</ADD>" _
                      & "<ADD> SET: SVTODATE :" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</ADD>" _
                      & "<ADD> SET: GSTShowPartyAddress : " & ShowPartyAddress & "</ADD>" _
                      & "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                TallyResponse = Nothing
                TallyResponse = Response_TallyRequest()

                Try
                    TallyResponse = TallyResponse.Replace("?", "")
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

            ' As in PartyGSTIN, an empty reply compares equal to Nothing and ends the run here.
            If TallyResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim htmlData As String = TallyResponse
                Dim RegexObj As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim cdataXML As String = RegexObj.Replace(htmlData, "")
                TallyResponse = cdataXML
            Catch ex As Exception
            End Try

            Try
                Dim xmldoc As XmlDocument
                Dim xmlnode As XmlNodeList
                xmldoc = New XmlDocument
                Try
                    xmldoc.Load(New StringReader(TallyResponse))
                Catch ex As Exception
                    GetNewXMLFile(TallyResponse)
                    xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' There is no TITLE wrapping in this path. Each tag kind is gathered from
                ' ENVELOPE's direct children, in document order, into its own ArrayList.
                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each singleNode As XmlNode In xmlnode

                    Dim xnode As XmlNodeList = singleNode.SelectNodes("MULTILEDSLNO")

                    Dim MLedSNO As String = Nothing
                    Dim MLedSlno As New ArrayList
                    For Each TitleTag As XmlNode In xnode
                        Try
                            ' Empty serial numbers are left out of MLedSlno, but the row count
                            ' below comes from xnode.Count, which includes them.
                            If TitleTag.InnerText <> "" Then
                                MLedSNO = TitleTag.InnerText
                                MLedSlno.Add(MLedSNO)
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                    Dim xnode1 As XmlNodeList = singleNode.SelectNodes("MULTILEDLEDNAME")

                    Dim MLedName As String = Nothing
                    Dim MLedName1 As New ArrayList
                    For Each TitleTag As XmlNode In xnode1
                        Try
                            MLedName = TitleTag.InnerText
                            MLedName1.Add(MLedName)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim Address As XmlNodeList = singleNode.SelectNodes("MULTILEDADDRESS")

                    Dim MAddress As String = Nothing
                    Dim MAddress1 As New ArrayList

                    For Each TitleTag As XmlNode In Address
                        Try

                            MAddress = TitleTag.InnerText
                            MAddress1.Add(MAddress)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim Country As XmlNodeList = singleNode.SelectNodes("COUNTRYNAME")

                    Dim MCountry As String = Nothing
                    Dim MCountry1 As New ArrayList
                    For Each TitleTag As XmlNode In Country
                        Try

                            MCountry = TitleTag.InnerText
                            MCountry1.Add(MCountry)

                        Catch ex As Exception

                        End Try

                    Next


                    Dim State As XmlNodeList = singleNode.SelectNodes("LEDSTATENAME")

                    Dim MLedState As String = Nothing
                    Dim MLedState1 As New ArrayList
                    For Each TitleTag As XmlNode In State
                        Try
                            MLedState = TitleTag.InnerText
                            MLedState1.Add(MLedState)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim PartyType As XmlNodeList = singleNode.SelectNodes("GSTREGISTRATIONTYPE")
                    Dim MPartyType As String = Nothing
                    Dim MPartyType1 As New ArrayList
                    For Each Partytitle As XmlNode In PartyType
                        Try
                            ' Empty registration types are left out, so this list can be shorter
                            ' than xnode.
                            If Partytitle.InnerText <> "" Then
                                MPartyType = Partytitle.InnerText
                                MPartyType1.Add(MPartyType)
                            End If
                        Catch ex As Exception

                        End Try

                    Next

                    Dim GSTIN As XmlNodeList = singleNode.SelectNodes("PARTYGSTIN")
                    Dim MGSTIN As String = Nothing
                    Dim MGSTIN1 As New ArrayList
                    For Each GSTIONTAG As XmlNode In GSTIN
                        Try
                            ' Empty GSTINs are left out as well, so MGSTIN1 can hold fewer items
                            ' than there are records.
                            If GSTIONTAG.InnerText <> "" Then
                                MGSTIN = GSTIONTAG.InnerText
                                MGSTIN1.Add(MGSTIN)
                            End If
                        Catch ex As Exception

                        End Try

                    Next


                    ' Adds one grid row per MULTILEDSLNO node, and each cell takes the item at the
                    ' same index of its list. An index past the end of a list throws, is caught,
                    ' and leaves that cell blank. With three serial numbers and two non-empty
                    ' GSTINs, rows one and two get those two GSTINs in order, and row three's
                    ' GSTIN cell stays empty.
                    For index = 0 To xnode.Count - 1
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = MLedSlno(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = MAddress1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = MCountry1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedState1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MPartyType1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = MGSTIN1(index)
                        Catch ex As Exception
                        End Try
                    Next
                Next

                ' Set only after parsing succeeds; it is the base name used for the new sheet.
                GFName = "Party_GSTIN"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim SheetName As String = Nothing
            ' Unlike PartyGSTIN, an empty grid stops here with a message, and no sheet is added.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
                ' Adds the sheet after the active one and activates it; naming then uses the same
                ' millisecond-suffix retry as in PartyGSTIN.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim SholistName As String = GFName
                Try
                    Dim FFSD As String = ListOfSheetNames(SholistName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FFSD
                Catch ex As Exception
                    Dim FFSD As String = ListOfSheetNames(SholistName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FFSD & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                For i = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    Dim tabTxt As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tabTxt, TextDataFormat.UnicodeText)
                    ' Pastes from A2 down to row RowCount + 1, leaving row 1 for the headers
                    ' written just above.
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)
                With Globals.ThisAddIn.Application.ActiveSheet.Tab
                    .ColorIndex = 33

                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With


                With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                With Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow
                    .FreezePanes = True
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Same width cap of 80 with wrapping as in PartyGSTIN, applied before the Address
                ' column is removed.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' Scans header cells from column 50 down to 1, so deleting a column only
                    ' shifts columns already checked. A column is removed only when the check box
                    ' is clear and its header is exactly Address; headers past column 50 are never
                    ' examined.
                    For col As Integer = 50 To 1 Step -1
                        If Chk_PartyAddr.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "Address" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                    Next
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception

                End Try
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                'Selecting entire data except first row
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:AN2").Select()
                'making whole data left aligned 
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                ' The span A2:AN2 widens to columns A through AN, so column A stays left-aligned
                ' here, unlike the right alignment in PartyGSTIN.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex4 As Exception

            End Try
            Try
                'Selecting first row only
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                'First row is made left aligned
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' The header row ends up left-aligned, replacing the centring set during
                ' formatting.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex4 As Exception

            End Try

            EndProgressBar()
            Try
                ' Removes the fallback file from GetNewXMLFile if one was written during this run
                ' or an earlier one.
                If (File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' On success the form closes. After the outer Catch the form stays open, and only
            ' screen updating and alerts are turned back on.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Closes without sending any request, and turns alerts and screen updating back on whatever
    ''' their current state is.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Opens the PartyGSTIN.html topic in the help file named by TCAAT_gReHelpFile; any exception,
    ''' such as a missing file, is swallowed.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "PartyGSTIN.html")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maps a two-digit month string to its three-letter English abbreviation, so "04" gives "Apr".
    ''' Any other text, including "4" or "13", is returned unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception
        End Try

        Return Num
    End Function
    ''' <summary>
    ''' Writes a line-filtered copy of the reply to test_Db.XML under pfFolderPath for the callers'
    ''' fallback load. Any existing file is deleted first. The text is then split into lines, and
    ''' every line holding an opening or closing UDF-prefixed tag is dropped whole, along with
    ''' anything else on that line. Errors are swallowed, so a failed write shows up only when the
    ''' caller's Load of the file throws.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' vbCrLf is listed first, so a Windows line break counts as one separator instead of
            ' leaving an empty entry between its two characters. StringSplitOptions.None keeps
            ' lines that really are blank.
            Dim words As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lstline As List(Of String) = New List(Of String)(words)

            ' Walks backward so that RemoveAt only shifts lines already checked.
            For i As Integer = lstline.Count - 1 To 0 Step -1
                If (lstline.Item(i).Contains("<UDF:")) Or (lstline.Item(i).Contains("</UDF:")) Then
                    lstline.RemoveAt(i)
                End If
            Next
            ' WriteAllLines ends every kept line with the system newline, so the file's line
            ' endings can differ from those in the reply.
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", lstline)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Releases the COM wrapper passed in. Setting obj to Nothing clears only this method's ByVal
    ''' copy, not the caller's variable. GC.Collect sits in Finally, so it runs whether or not the
    ''' release throws.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Deletes every fully blank row from the last used row up to row 1 and then saves the workbook
    ''' with alerts suppressed.
    ''' </summary>
    Private Sub EmpRow()
        Try
            StartPrB()
            ' The last used row is UsedRange.Row plus its row count minus one, so a used range
            ' starting at row 3 with 10 rows ends at row 12. The loop still runs down to row 1, so
            ' in that example the blank rows 1 and 2 are deleted too and the data moves up to row
            ' 1.
            Dim introw As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            Dim x As Long
            ' Goes bottom-up so each deletion only shifts rows already visited. CountA of 0 means
            ' the row has no non-empty cell.
            For x = introw To 1 Step -1

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(x)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(x).entirerow.delete()

                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndPrb()
        Catch ex As Exception
            EndPrb()
        End Try
    End Sub
    ''' <summary>
    ''' Switching between the two radio buttons fires both handlers, but each acts only when its own
    ''' button becomes checked. Gateway mode hides GroupBox4.
    ''' </summary>
    Private Sub Rb_TallyGateway_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Custom mode shows GroupBox4. Its dates are sent only in the custom branch of cmdOK_Click.
    ''' </summary>
    Private Sub Rb_Custom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GroupBox4.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Resends the request text held in gReSecFld instead of building one, then parses and builds
    ''' the sheet like cmdOK_Click. It skips the Address deletion and uses the column A and header
    ''' alignments of PartyGSTIN. No empty-text filtering is done, so when every record carries all
    ''' seven tags the lists have equal length and stay aligned by index.
    ''' </summary>
    Public Sub Master_PartyGSTIN()

        Globals.ThisAddIn.Application.ScreenUpdating = False

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()

            Dim TallyResponse As String = Nothing

            RequestXML = Nothing
            Try
                ' gReSecFld must already hold a complete envelope; in this form only PartyGSTIN
                ' assigns it. If it is Nothing, the request is made with RequestXML set to
                ' Nothing.
                RequestXML = gReSecFld
                TallyResponse = Nothing
                TallyResponse = Response_TallyRequest()

                Try
                    TallyResponse = TallyResponse.Replace("?", "")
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

            ' An empty or null reply ends the run here, before any parsing.
            If TallyResponse = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim htmlData As String = TallyResponse
                Dim RegexObj As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim cdataXML As String = RegexObj.Replace(htmlData, "")
                TallyResponse = cdataXML
            Catch ex As Exception
            End Try

            Try
                Dim xmldoc As XmlDocument
                Dim xmlnode As XmlNodeList

                xmldoc = New XmlDocument
                Try
                    xmldoc.Load(New StringReader(TallyResponse))
                Catch ex As Exception
                    GetNewXMLFile(TallyResponse)
                    xmldoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each singleNode As XmlNode In xmlnode

                    ' Each tag kind is collected from ENVELOPE's direct children in document
                    ' order, and the lists are joined by position below.
                    Dim xnode As XmlNodeList = singleNode.SelectNodes("MULTILEDSLNO")

                    Dim MLedSNO As String = Nothing
                    Dim MLedSlno As New ArrayList
                    For Each TitleTag As XmlNode In xnode
                        Try
                            MLedSNO = TitleTag.InnerText
                            MLedSlno.Add(MLedSNO)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim xnode1 As XmlNodeList = singleNode.SelectNodes("MULTILEDLEDNAME")

                    Dim MLedName As String = Nothing
                    Dim MLedName1 As New ArrayList
                    For Each TitleTag As XmlNode In xnode1
                        Try
                            MLedName = TitleTag.InnerText
                            MLedName1.Add(MLedName)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim Address As XmlNodeList = singleNode.SelectNodes("MULTILEDADDRESS")

                    Dim MAddress As String = Nothing
                    Dim MAddress1 As New ArrayList

                    For Each TitleTag As XmlNode In Address
                        Try

                            MAddress = TitleTag.InnerText
                            MAddress1.Add(MAddress)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim Country As XmlNodeList = singleNode.SelectNodes("COUNTRYNAME")

                    Dim MCountry As String = Nothing
                    Dim MCountry1 As New ArrayList
                    For Each TitleTag As XmlNode In Country
                        Try

                            MCountry = TitleTag.InnerText
                            MCountry1.Add(MCountry)

                        Catch ex As Exception

                        End Try

                    Next


                    Dim State As XmlNodeList = singleNode.SelectNodes("LEDSTATENAME")

                    Dim MLedState As String = Nothing
                    Dim MLedState1 As New ArrayList
                    For Each TitleTag As XmlNode In State
                        Try
                            MLedState = TitleTag.InnerText
                            MLedState1.Add(MLedState)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim PartyType As XmlNodeList = singleNode.SelectNodes("GSTREGISTRATIONTYPE")
                    Dim MPartyType As String = Nothing
                    Dim MPartyType1 As New ArrayList
                    For Each Partytitle As XmlNode In PartyType
                        Try
                            MPartyType = Partytitle.InnerText
                            MPartyType1.Add(MPartyType)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim GSTIN As XmlNodeList = singleNode.SelectNodes("PARTYGSTIN")
                    Dim MGSTIN As String = Nothing
                    Dim MGSTIN1 As New ArrayList
                    For Each GSTIONTAG As XmlNode In GSTIN
                        Try
                            MGSTIN = GSTIONTAG.InnerText
                            MGSTIN1.Add(MGSTIN)
                        Catch ex As Exception

                        End Try

                    Next
                    ' Adds one row per MULTILEDSLNO node. A list shorter than xnode leaves the
                    ' trailing cells of that column blank, because the out-of-range read is
                    ' caught.
                    For index = 0 To xnode.Count - 1
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = MLedSlno(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = MAddress1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = MCountry1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedState1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MPartyType1(index)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = MGSTIN1(index)
                        Catch ex As Exception
                        End Try
                    Next
                Next

                GFName = "Party_GSTIN"
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Dim SheetName As String = Nothing
            ' An empty grid stops here with a message, and no sheet is added.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
                ' Adds the new sheet after the active one and activates it. Naming uses the
                ' millisecond-suffix retry if the first name can't be set.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim SholistName As String = GFName
                Try
                    Dim FFSD As String = ListOfSheetNames(SholistName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FFSD
                Catch ex As Exception
                    Dim FFSD As String = ListOfSheetNames(SholistName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = FFSD & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                For i = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString()
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    Dim tabTxt As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tabTxt, TextDataFormat.UnicodeText)
                    ' Pastes the headerless clipboard text into A2 down to row RowCount + 1, so 10
                    ' grid rows fill rows 2 to 11.
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)
                With Globals.ThisAddIn.Application.ActiveSheet.Tab
                    .ColorIndex = 33

                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With


                With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                With Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow
                    .FreezePanes = True
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Caps used columns at width 80 with wrapping, as in the other two entry points.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try

                ' Right-aligns column A and, next, centres row 1, matching the final layout of
                ' PartyGSTIN rather than that of cmdOK_Click.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex4 As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex4 As Exception

            End Try

            EndProgressBar()
            Try
                ' Removes the fallback file if the parse had to use it, or if an earlier run left
                ' one behind.
                If (File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes on success, and the steps after End Try restore screen updating and
            ' alerts again, including after the outer Catch.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
