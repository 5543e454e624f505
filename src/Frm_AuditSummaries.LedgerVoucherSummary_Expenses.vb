' Pulls ledger voucher rows for every ledger checked in Chk_SelectLedger and writes them to a new
' Excel worksheet with lookup, net amount and formatting columns. For each ledger, an XML request
' is built into RequestXML from the escaped name and the picker dates. The text returned by
' Response_TallyRequest is then normalised and parsed, and the direct children of the ENVELOPE
' root are gathered into parallel lists that become rows of DGV_LedVch_Summary_2. After the loop
' the grid is copied through the clipboard onto a new sheet, which is then filtered, sorted,
' passed to LedgerVoucherSummaryClassify and widened with VLOOKUP results against the sheet named
' by Deleted_ShtName1. Form fields such as Ledger, NoRecord_All, ShtArrangement,
' LedgerVchSummary_Del and SheetFileName carry state to other members, and many Excel steps act on
' whatever sheet is active, so their order matters.
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Xml


Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Runs extraction, export and enrichment in one pass. Rows already in DGV_LedVch_Summary_2 are
    ''' not removed here, so they count in the RowCount test below and are exported with the new
    ''' ones.
    ''' </summary>
    Private Sub LedgerVoucherSummary_Expenses()
        ' RequestXML is reset once, before the loop, not once per ledger.
        RequestXML = Nothing

        Dim Text As String = Nothing
        STartProgressBar()
        'Validate accountname before extracting accountdata
        LoadValidLedger()

        ' SelectAll runs on the checklist before its CheckedItems are enumerated, so both the loop
        ' and the no-record branch read the list as it stands after that call.
        SelectAll(Chk_SelectLedger)
        ' Alerts and screen updates stay off for the whole extraction. Inside the loop,
        ' ScreenUpdating comes back on only in the no-response path, and DisplayAlerts only around
        ' the sheet delete.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Each checked ledger gets its own request, parse and batch of grid rows. A failure in one
        ' ledger is caught inside the iteration, so the loop goes on to the next ledger.
        For Each Item In Chk_SelectLedger.CheckedItems

            ' Ledger is a form field rather than a local. It is escaped below and unescaped again
            ' when rows are written, so whatever form it has at a failure point is what the catch
            ' adds to NoRecord_All.
            Ledger = Item.ToString()

            ' Each check below runs in turn: a name containing &, a double quote or an angle
            ' bracket gets all of these escaped, because the name is concatenated into the
            ' request XML.
            If (Ledger.Contains("&")) Then
                ' Ampersands must be escaped before the other entities are inserted. Doing it
                ' later would turn an already written &quot; into &amp;quot;. For example, "A&B"
                ' becomes "A&amp;B".
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("'")) Then
                Try
                Catch ex As Exception
                End Try
            End If
            If (Ledger.Contains("""")) Then
                Try
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception
                End Try
            Else
                Ledger = Ledger

            End If
            ' Angle brackets are escaped unconditionally, so "A<B" becomes "A&lt;B" and cannot
            ' close the LEDGERNAME element early.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

            Try
                If Rb_TallyGateway.Checked = True Then
                    ' Dates are written as day/month/year with no zero padding, so a start date on
                    ' day 5 of month 3 gives "5/3/" followed by the year.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export" & "</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Builds exactly the same request as the other option. If neither option is
                    ' checked, RequestXML keeps whatever value it already had.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export" & "</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If
                Text = Nothing
                ' Response_TallyRequest is called only after RequestXML has been assigned above.
                Text = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the response. A Nothing response makes
                    ' Replace throw; the exception is swallowed and Text stays Nothing.
                    Text = Text.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Reached when building or sending the request fails. The message is shown for
                ' this ledger, but the loop still continues, with Text possibly Nothing.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
            Try
                ' HttpReplace runs here on every iteration, in addition to the inner call above
                ' when that path succeeded.
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim str As String = Nothing
            str = RTxt_XML1.Text

            str = Text
            ' The response goes on the clipboard only when it is non-empty, because
            ' Clipboard.SetText raises an exception for null or empty text.
            If Not String.IsNullOrEmpty(str) Then Clipboard.SetText(str)


            'MOVE XML DATA TO NEW SHEET

            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                Try
                    ' Carriage returns and line feeds become spaces so the tag patterns below can
                    ' match across former line breaks. The Try absorbs a Nothing response.
                    str = str.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    str = str.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' Dropping empty date elements keeps them out of the DSPVCHDATE count, which
                ' decides how many grid rows this ledger produces.
                If str.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    str = str.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If str.Contains("</DSPVCHCRAMT>") Then
                    ' An empty narration element is inserted after every credit amount. This gives
                    ' each voucher a VCHLEDNARREXPLOSION node, so the narration list stays aligned
                    ' by index with the date list.
                    str = str.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where a real narration already followed the credit amount, separated by exactly
                ' six spaces, the inserted empty element is removed again. "</DSPVCHCRAMT>
                ' <VCHLEDNARREXPLOSION>x" therefore ends with one narration node; any other
                ' spacing keeps both.
                If str.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    str = str.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try

            ' The cleaned copy goes back into Text, which is what the rest of the iteration
            ' parses.
            Text = str
            Try
                ' All double quotes are stripped from the whole response before parsing, including
                ' attribute quotes.
                Text = Text.Replace("""", "").Trim()
            Catch ex As Exception
            End Try


            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try


            'For del xl sheet1 After Copyying Data To XL
            Try
                ' Worksheets.Add above makes the new sheet active, so this deletes that same sheet
                ' again. Alerts are suppressed so Excel does not ask for confirmation.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
            End Try
            EndProgressBar()
            ' The progress window shows the ledger name in its currently escaped form.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, both Nothing and an empty string compare equal to vbNullString, so
            ' either one skips the entity cleanup.
            If Text = vbNullString Then
                EndProgressBar()
            Else
                Dim removeBlankLines As Regex
                Dim formattedText As String
                Try
                    'Instantiate regex and remove blanklines.
                    Dim input As String = Text
                    ' Removes encoded CRLF, LF and CR sequences and encoded double quotes, so
                    ' "a&#13;&#10;b" becomes "ab". CRLF is listed first so the pair is removed as
                    ' one match.
                    removeBlankLines = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    formattedText = removeBlankLines.Replace(input, "")

                    'Get back the final formattedText from the regex
                    Text = formattedText
                Catch ex As Exception
                End Try
            End If
            Try

                ' Character 5 is not allowed in XML 1.0 documents and would make the load below
                ' fail, so it is turned into a space.
                Text = Text.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try
            Try
                ' A fresh document is created for each ledger, so nodes from an earlier response
                ' are never reread.
                Dim xmlDoc As New XmlDocument()
                Try
                    ' Parsing straight from the string is tried first. If it fails, GetNewXMLFile
                    ' is called and the document is read from the fixed file path instead; that
                    ' file is deleted once it has been loaded.
                    xmlDoc.Load(New StringReader(Text))
                Catch ex As Exception
                    GetNewXMLFile(Text)
                    Try : xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    Finally
                        Try : File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") : Catch ex2 As Exception : End Try
                    End Try

                End Try
                Try
                    Text = Text.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                ' The absolute path /ENVELOPE yields a node only when the root is named ENVELOPE.
                ' Any other root gives no nodes, no rows and no exception, so the ledger is then
                ' not added to NoRecord_All.
                Dim nodes1 As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE As String = Nothing
                ' These seven parallel lists are created fresh for each ledger. Position n in
                ' every list is meant to describe the same voucher, and the grid rows below read
                ' all of them by that shared index.
                Dim Arr_Dspvchdate As New ArrayList

                Dim DSPVCHTYPE_S As String = Nothing
                Dim Arr_DSPVCHTYPE_S As New ArrayList

                Dim DSPVCHTYPE_E As String = Nothing
                Dim Arr_DSPVCHTYPE_E As New ArrayList

                Dim Dspexplvchnumber As String = Nothing
                Dim Arr_Dspexplvchnumber As New ArrayList

                Dim DSPVCHDRAMT As String = Nothing
                Dim Arr_Dspvchdramt As New ArrayList

                Dim Dspvchcramt As String = Nothing
                Dim Arr_dspvchcramt As New ArrayList

                Dim VCHLEDNARREXPLOSION As String = Nothing
                Dim Arr_Vchlednarrexplosion As New ArrayList

                For Each node1 As XmlNode In nodes1
                    Dim Intbodycnt As Integer = 0
                    ' Only direct children of ENVELOPE are selected, and the number of DSPVCHDATE
                    ' nodes alone sets how many rows this ledger adds.
                    Dim nodes As XmlNodeList = node1.SelectNodes("DSPVCHDATE")
                    For Each childnoode As XmlNode In nodes
                        Try
                            DSPVCHDATE = childnoode.InnerText
                            Arr_Dspvchdate.Add(DSPVCHDATE)
                        Catch ex As Exception
                        End Try
                    Next
                    ' Account values go into the list that is written to grid column 2.
                    Dim nodes2 As XmlNodeList = node1.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each childnoode As XmlNode In nodes2
                        Try
                            DSPVCHTYPE_S = childnoode.InnerText
                            Arr_DSPVCHTYPE_S.Add(DSPVCHTYPE_S)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodes3 As XmlNodeList = node1.SelectNodes("DSPVCHTYPE")
                    For Each childnoode As XmlNode In nodes3
                        Try
                            ' An empty type is stored as "-" so the entry still takes its slot in
                            ' the list.
                            If childnoode.InnerText <> "" Then
                                DSPVCHTYPE_E = childnoode.InnerText
                            Else
                                DSPVCHTYPE_E = "-"

                            End If

                            Arr_DSPVCHTYPE_E.Add(DSPVCHTYPE_E)

                        Catch ex As Exception
                        End Try
                    Next

                    Dim nodes4 As XmlNodeList = node1.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each childnoode As XmlNode In nodes4
                        Try
                            ' A whitespace-only number passes this test, trims to an empty string
                            ' and is stored empty rather than as "-".
                            If (childnoode.InnerText <> "") Then
                                Dspexplvchnumber = childnoode.InnerText.Trim()
                                ' Surrounding spaces are trimmed first. When more than six
                                ' characters remain, this drops the first six and then, after
                                ' trimming again, the last one: a 10-character value keeps its
                                ' middle three. A shorter value is kept as it is, so every node
                                ' adds one entry.
                                If Dspexplvchnumber.Length > 6 Then
                                    Dspexplvchnumber = Dspexplvchnumber.Remove(0, 6).Trim()
                                    If Dspexplvchnumber.Length > 0 Then Dspexplvchnumber = Dspexplvchnumber.Remove(Dspexplvchnumber.Length - 1)
                                End If
                            Else
                                Dspexplvchnumber = "-"

                            End If

                            Arr_Dspexplvchnumber.Add(Dspexplvchnumber)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim nodes5 As XmlNodeList = node1.SelectNodes("DSPVCHDRAMT")
                    For Each childnoode As XmlNode In nodes5
                        Try
                            DSPVCHDRAMT = childnoode.InnerText
                            ' Every hyphen is removed, so a debit of "-1500.00" is stored as
                            ' "1500.00". Credit amounts below keep their sign.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            Arr_Dspvchdramt.Add(DSPVCHDRAMT)

                        Catch ex As Exception
                        End Try
                    Next
                    Dim nodes6 As XmlNodeList = node1.SelectNodes("DSPVCHCRAMT")
                    For Each childnoode As XmlNode In nodes6
                        Try
                            Dspvchcramt = childnoode.InnerText
                            Arr_dspvchcramt.Add(Dspvchcramt)
                        Catch ex As Exception
                        End Try
                    Next
                    Try
                        ' If selecting narration nodes fails, a single "-" is added so this ledger
                        ' still has at least one narration entry.
                        Dim nodes7 As XmlNodeList = node1.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each childnoode As XmlNode In nodes7
                            Try
                                If (childnoode.InnerText <> "") Then
                                    VCHLEDNARREXPLOSION = childnoode.InnerText
                                Else
                                    VCHLEDNARREXPLOSION = "-"

                                End If
                                Arr_Vchlednarrexplosion.Add(VCHLEDNARREXPLOSION)
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                        VCHLEDNARREXPLOSION = "-"
                        Arr_Vchlednarrexplosion.Add(VCHLEDNARREXPLOSION)

                    End Try
                    ' A grid row is added for each date index. If another list has fewer entries,
                    ' reading that index throws, the catch leaves the cell empty, and the row is
                    ' still kept.
                    For IntCnt As Integer = 0 To nodes.Count - 1

                        DGV_LedVch_Summary_2.Rows.Add()
                        Try

                            ' Each cell is written inside its own Try, so one missing value does
                            ' not stop the rest of the row.
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(0).Value = Arr_Dspvchdate(IntCnt)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Reverses the escaping done before the request, with &amp; handled
                            ' last. A name that originally contained the text "&quot;" was sent as
                            ' "&amp;quot;" and comes back as "&quot;", not as a quote mark.
                            Ledger = Ledger.Replace("&quot;", """").Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(2).Value = Arr_DSPVCHTYPE_S(IntCnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(3).Value = Arr_DSPVCHTYPE_E(IntCnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(4).Value = Arr_Dspexplvchnumber(IntCnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(5).Value = Arr_Dspvchdramt(IntCnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(6).Value = Arr_dspvchcramt(IntCnt)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(7).Value = Arr_Vchlednarrexplosion(IntCnt)
                        Catch ex As Exception
                        End Try

                    Next
                Next
            Catch ex As Exception
                ' Any failure in parsing or row building lands here. The ledger is recorded in
                ' NoRecord_All and the loop moves on to the next checked ledger.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try

        Next

        ' GFName is set once, after all ledgers, whichever branch follows.
        GFName = "Ledger_Voucher"

        ' An empty grid after all ledgers means nothing was extracted, so a placeholder sheet is
        ' written instead of the export.
        If DGV_LedVch_Summary_2.RowCount = 0 Then
            ' None of the checked ledgers returned vouchers, so every checked item is recorded
            ' here.
            For Each NoRecItem In Chk_SelectLedger.CheckedItems
                NoRecord_All.Add(NoRecItem.ToString())
            Next
            ' The added sheet becomes active, so the naming and writing below target it.
            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ShtNm As String = "ExpensesLedgerVouchers"
            Try
                ' ListOfSheetNames turns the base name into the listed name, and the sheet gets a
                ' "Vch_" prefix on top of that.
                Dim ShtFileName As String = ListOfSheetNames(ShtNm)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & ShtFileName
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True


                EndProgressBar()


                ' LedgerVchSummary_Del records the placeholder sheet's name.
                LedgerVchSummary_Del = Globals.ThisAddIn.Application.ActiveSheet.Name

                ' Leaving here skips all the formatting below, the ShtArrangement entry and the
                ' final sheet selection. If any step in this Try fails, the method instead falls
                ' through and formats the placeholder sheet.
                Exit Sub
            Catch

            End Try

        Else


            'MOVE DATAGRIDVIEW DATA TO NEW SHEET WHICHEVER CONTAIN THEM WILL BE THERE
            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ShtNm As String = "ExpensesLedgerVouchers"

            Try
                ' SheetFileName holds the listed name; the sheet itself is given a Vch_ prefix.
                SheetFileName = ListOfSheetNames(ShtNm)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try
            ' Recorded even when renaming failed; in that case the sheet keeps the name Excel gave
            ' it.
            LedgerVchSummary_Del = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim intCnt As Integer = 0

            'Insert headers from datagrid view column header text
            For intCnt = 0 To DGV_LedVch_Summary_2.Columns.Count - 1
                ' Excel cells are 1-based, so grid column index 0 goes to column 1 of the header
                ' row.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intCnt + 1) = DGV_LedVch_Summary_2.Columns(intCnt).HeaderText.ToString()
            Next


            Dim worksheetObj As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value

            With worksheetObj
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' Copying without header text means the clipboard holds only data rows, which
                ' start at row 2 under the headers written above.
                DGV_LedVch_Summary_2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary_2.SelectAll()
                ' The Unicode text form of the selected cells is tab-separated columns and
                ' line-separated rows, which Paste spreads across the selected range.
                Dim temp As String = TryCast(DGV_LedVch_Summary_2.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(temp, TextDataFormat.UnicodeText)
                ' The range ends at grid RowCount plus one because row 1 holds headers, so 120
                ' grid rows fill A2 through row 121.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary_2.ColumnCount) & DGV_LedVch_Summary_2.RowCount + 1, misValue).Select()
                .Paste()

                Clipboard.Clear()
            End With

            ' releaseObject1 receives the worksheet reference after its last use in this block.
            releaseObject1(worksheetObj)


            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select() 'freeze the rows after 1
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'selects 1st cell on sheet
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter 'to align the text in the header to the center in the row
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True ' to make the header row of column in sheet bold
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit() 'to ADJUST the column width to fit words

            For colCnt = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Select the colCnt+1 column of the summary worksheet
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCnt + 1).entirecolumn.select()

                ' If the column width is greater than 80 
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                    ' Set column width to 80
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    ' Set the contents of the column to wrap

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCnt + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCnt + 1).select()

            Next
        End If
        ' ShtArrangement records the export sheet. On the failure path of the no-record branch, it
        ' records the placeholder sheet instead.
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
        Try
            ' The harmonising calls run here and again after sorting, and their failures are
            ' ignored both times.
            HormoniseColName()
            HormoniseWorksheetName()

        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select() 'select the 1st cell
            ' Selection.AutoFilter toggles filtering on the region around A1, which turns it on
            ' for a fresh sheet.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
        Try
            ' Alignments follow the layout at paste time: A holds dates, B and C hold ledger and
            ' account, D to F hold type, number and debit, and G holds credit.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try

        Try

            ' At paste time, column H held the eighth grid column, the narration values, which are
            ' dropped here.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
            ' F and G held the debit and credit amounts at paste time. The Comma style shows them
            ' with thousands separators.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.EntireRow.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try
        Try
            ' Rows with a blank in column D are removed. Because empty types were stored as "-", a
            ' blank cell here arises only when the type list ran short. When there are no blank
            ' cells, SpecialCells raises an error, which the Catch absorbs.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Clearing the fields first stops sort keys from an earlier sort on this sheet being
            ' applied as well.
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Clear
            ' The primary key is column B and the secondary key is column A, across every row
            ' below the header. Rows are therefore grouped by their B value and ordered by column
            ' A within each group.
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
            ' Any failure while sorting shows "No records found" and closes the form.
            EndProgressBar()
            MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Close()
            Exit Sub
        End Try
        EndProgressBar()
        Try
            ' Removes the XML file at the fixed path if it is still present.
            If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then 'for pick data from xml file 
                File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try
        EndProgressBar()
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        'Formatting the xl with additional fields
        '1)Parent of ledgername and corresponding Ledgername
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").HorizontalAlignment = XlHAlign.xlHAlignLeft ' to set align of the parentname of ledgername to left
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        EndProgressBar()
        ' Del_EmpCol and LedgerVoucherSummaryClassify run on the active export sheet before the
        ' lookup columns are added.
        Del_EmpCol()
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        LedgerVoucherSummaryClassify()
        ' The used row count is taken after classification and later sets the last row of the
        ' lookup AutoFill ranges.
        Dim cnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        Try
            ' Cutting D:E and inserting the cells at B moves those two columns to B and C,
            ' shifting the old B and everything after it two places right.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select
            Globals.ThisAddIn.Application.Selection.Cut
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Try
                ' A placeholder sheet that reaches this point is left as it is, without lookup
                ' columns.
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            ' Inserting twice at B opens two empty columns, B and C, for the parent and primary
            ' group of the column A value.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfLedgername"
            ' Two more empty columns at E and F take the same two lookups for the value in column
            ' D.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfCorrLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfCorrLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
            ' Exact-match lookup of the column A value in the first column of rows 2 to LedgersCnt
            ' on the sheet named in Deleted_ShtName1, returning the second column. With LedgersCnt
            ' 50, the table is R2C1:R50C3. No match gives #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select
            ' Uses the same table but returns its third column; RC[-2] from column C points back
            ' to column A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Try
                ' AutoFill copies the pair of formulas down to row cnt, with the relative
                ' references following each row.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & cnt & ""))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & cnt & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
            ' Pasting values over the formulas keeps the looked-up text in place and removes the
            ' cells' dependence on the lookup sheet.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            ' From E and F, RC[-1] and RC[-2] both point to column D.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F2").Select
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & cnt & ""))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & cnt & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

            Try
                Dim Row_Cnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                ' Subtracts the column immediately to the left from the one two places to the
                ' left, so 1500 and 200 give 1300. The formula is then filled down to Row_Cnt and
                ' replaced by its values.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & Row_Cnt & ""))

                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & Row_Cnt & "").Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            Catch ex As Exception
                ' A failure in the net amount step only shows the message; the workbook is still
                ' saved below.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ' The workbook is saved only when every earlier step in this outer Try succeeded.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' Alerts and screen updating are both left off when the method returns.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The sheet named by LedgerVchSummary, not the export sheet, is selected and then renamed
        ' through ListOfSheetNames.
        Globals.ThisAddIn.Application.Sheets(LedgerVchSummary & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("LedgerVoucherSummary")

    End Sub

End Class
