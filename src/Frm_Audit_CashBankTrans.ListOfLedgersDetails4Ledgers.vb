' For each ledger ticked in Chk_ListOfLedgers, escapes the name, builds an XML export request for
' that ledger's vouchers over a range of years, fetches the reply through Response_TallyRequest,
' repairs and cleans the text, and parses it into rows of DGV_LedVch_Summary. The ledger name, the
' request text and the Validation flag are form-level fields rather than locals, and each is set
' before the step that uses it. After every ledger is done, the grid goes through the clipboard
' onto a new worksheet. That sheet is then formatted and sorted, and the parent and primary group
' columns are removed unless their boxes are checked. When no rows are collected, a placeholder
' sheet saying no records were found is made instead, and a temporary XML file used as a fallback
' parser input is deleted on either path.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and reads only form state: the checked ledgers, the two source radio
    ''' buttons, the parent and primary group boxes, and the year fields gReMinVal and gReMaxVal.
    ''' Its results are the worksheet it adds and the names it appends to NoRecord_All.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Ledgers()

        ' Excel redraw and prompts stay off for the whole run. In this method, ScreenUpdating is
        ' set back to True only when a request throws.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            ' SelectAll runs on the ledger list before the loop reads CheckedItems, and any
            ' exception from it is ignored.
            SelectAll(Me.Chk_ListOfLedgers)

        Catch ex As Exception

        End Try

        ' Rows gathered for every ledger build up in this one grid, so it is emptied once before
        ' the loop and not once per ledger.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        StartProgressBar1()

        Dim xmltxt As String = Nothing
        Dim xmlTxt_Review As String = Nothing
        ' RequestXML starts as Nothing. If neither source radio button is checked, the first
        ' ledger is requested with Nothing and each later ledger reuses the previous request text.
        RequestXML = Nothing
        ' Each checked ledger is handled in turn. A failure for one ledger is caught inside the
        ' loop, so the remaining ledgers still run.
        For Each oitem In Chk_ListOfLedgers.CheckedItems
            ' Ledger is a form field, so after the loop it holds the last ledger's name in
            ' whatever state the escaping and the row loop left it.
            Ledger = oitem.ToString


            ' The ledger name is spliced into RequestXML as raw text, so a bare & would leave the
            ' request without well-formed XML; it is sent as &amp;. Each listed accented letter is
            ' sent as its numeric character reference, which is its Unicode code point, e.g. Â
            ' (U+00C2) becomes &#194;. Double quotes are sent as &quot;. Each check below runs
            ' in turn, so every listed character found is rewritten.
            If Ledger.Contains("&") Then

                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' Runs after the & step, so the ampersands that &lt; and &gt; bring in are not escaped
            ' a second time. In the other order, < would end up as &amp;lt;.
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    Ledger = Ledger.Replace("Â", "&#194;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĉ") Then
                Try
                    Ledger = Ledger.Replace("Ĉ", "&#264;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ê") Then
                Try
                    Ledger = Ledger.Replace("Ê", "&#202;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĝ") Then
                Try
                    Ledger = Ledger.Replace("Ĝ", "&#284;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĥ") Then
                Try
                    Ledger = Ledger.Replace("Ĥ", "&#292;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Î") Then
                Try
                    Ledger = Ledger.Replace("Î", "&#206;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ĵ") Then
                Try
                    Ledger = Ledger.Replace("Ĵ", "&#308;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ô") Then
                Try
                    Ledger = Ledger.Replace("Ô", "&#212;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŝ") Then
                Try
                    Ledger = Ledger.Replace("Ŝ", "&#348;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Û") Then
                Try
                    Ledger = Ledger.Replace("Û", "&#219;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŵ") Then
                Try
                    Ledger = Ledger.Replace("Ŵ", "&#372;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ŷ") Then
                Try
                    Ledger = Ledger.Replace("Ŷ", "&#374;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("Ẑ") Then
                Try
                    Ledger = Ledger.Replace("Ẑ", "&#7824;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("â") Then
                Try
                    Ledger = Ledger.Replace("â", "&#226;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĉ") Then
                Try
                    Ledger = Ledger.Replace("ĉ", "&#265;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ê") Then
                Try
                    Ledger = Ledger.Replace("ê", "&#234;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĝ") Then
                Try
                    Ledger = Ledger.Replace("ĝ", "&#285;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĥ") Then
                Try
                    Ledger = Ledger.Replace("ĥ", "&#293;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("î") Then
                Try
                    Ledger = Ledger.Replace("î", "&#238;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ĵ") Then
                Try
                    Ledger = Ledger.Replace("ĵ", "&#309;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ô") Then
                Try
                    Ledger = Ledger.Replace("ô", "&#244;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŝ") Then
                Try
                    Ledger = Ledger.Replace("ŝ", "&#349;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("û") Then
                Try
                    Ledger = Ledger.Replace("û", "&#251;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŵ") Then
                Try
                    Ledger = Ledger.Replace("ŵ", "&#373;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ŷ") Then
                Try
                    Ledger = Ledger.Replace("ŷ", "&#375;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If

            ' SelectedLedgerName keeps the escaped form that goes into the request, for example A
            ' &amp; B.
            SelectedLedgerName = Ledger

            Try
                ' Both source options build the same request, and only the ledger name and the
                ' values gReMinVal and gReMaxVal vary. Because the day and month are fixed in the
                ' text, those two fields must hold only a year.
                If Rb_TallyGateway.Checked = True Then

                    RequestXML = _
                    "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & _
                    Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & _
                     gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = _
                 "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & _
                    Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & _
                     gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                End If

                xmltxt = Nothing

                ' Response_TallyRequest takes no arguments and is called right after RequestXML is
                ' set; its string result is the raw reply for this ledger.
                xmltxt = Response_TallyRequest()

                If Ledger.Contains("&#194;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Â")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Â")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#264;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#284;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#206;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Î")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#212;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#348;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Û")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Û")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#372;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#374;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#7824;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#226;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "â")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#234;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ê")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#293;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#238;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "î")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#244;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ô")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ô")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#349;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "û")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "û")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#373;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try

                ElseIf Ledger.Contains("&#7825;") Then

                    Try
                        xmltxt = xmltxt.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try

                    Try
                        xmltxt = xmltxt.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try

                Else
                    xmltxt = xmltxt.Replace("?", "")
                End If

                ' A reply made of an empty envelope means the ledger has no vouchers. Validation
                ' becomes Yes, and Continue For moves to the next ledger, skipping the sheet steps
                ' and grid rows below.
                If xmltxt.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                End If

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' A failure while building, sending or screening the request lands here. The user
                ' is told, and the loop goes on with whatever xmltxt holds, which can be Nothing.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", _
                "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try

            ' HttpReplace runs here on every path through the loop body, including after a caught
            ' request failure.
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            xmlTxt_Review = Nothing
            xmlTxt_Review = RTxt_XML.Text
            ' The review copy ends up as the reply text itself, because the value just read from
            ' RTxt_XML is replaced at once.
            xmlTxt_Review = xmltxt

            Try
                ' SetText throws on Nothing or empty text, and such failures are ignored. The
                ' clipboard is cleared again further down.
                Clipboard.SetText(xmlTxt_Review)
            Catch ex As Exception

            End Try

            ' Worksheets.Add places a new sheet after the active one and makes it active. That
            ' sheet is deleted again a few steps later.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
              (Type.Missing, _
              Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try

                Try
                    ' CR and LF become spaces, so the tag sequences matched below, which include
                    ' runs of spaces, are found within a single line of text.
                    xmlTxt_Review = xmlTxt_Review.Replace(vbCr, " ")
                Catch ex As Exception

                End Try

                Try
                    xmlTxt_Review = xmlTxt_Review.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                If xmlTxt_Review.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ' Empty date elements are removed because the number of DSPVCHDATE nodes later
                    ' sets how many grid rows this ledger produces.
                    xmlTxt_Review = xmlTxt_Review.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If xmlTxt_Review.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION element is put after every closing credit
                    ' amount tag.
                    xmlTxt_Review = xmlTxt_Review.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If

                If xmlTxt_Review.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ' Where a real VCHLEDNARREXPLOSION already followed the credit amount after
                    ' exactly six spaces, the empty one just added is taken out again, so that
                    ' entry keeps only the real one. Any other spacing leaves both elements in
                    ' place.
                    xmlTxt_Review = xmlTxt_Review.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If


            Catch ex As Exception

            End Try

            xmltxt = xmlTxt_Review

            Try

                ' Every literal double quote character is removed from the text, and surrounding
                ' whitespace is trimmed, before parsing.
                xmltxt = xmltxt.Replace("""", "").Trim
            Catch ex As Exception

            End Try


            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With alerts off, the delete runs without a confirmation prompt and removes the
                ' active sheet, which is the one added above.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try

            ' The progress bar is closed before the per-ledger message window is shown.
            EndProgressBar()

            ' The message shows the escaped name, e.g. "A &amp; B".
            Call WINCER_PF.processThread.Show( _
            "Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic a string compares equal to Nothing when it is Nothing or empty, so
            ' both cases skip the regex clean-up.
            If xmltxt = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim subjectString As String = xmltxt
                    ' Removes encoded line breaks and encoded double quotes from the text. For
                    ' example, "Line1&#13;&#10;Line2" becomes "Line1Line2". The CR LF pair is
                    ' listed first in the pattern, so it is matched as one unit.
                    Dim regexObjSplitter As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim dataLines As String = regexObjSplitter.Replace(subjectString, "")
                    ' xmltxt is replaced only if the regex step succeeds; if it throws, the text
                    ' stays as it was.
                    xmltxt = dataLines

                Catch ex As Exception

                End Try

            End If


            Try
                ' Character code 5 is not allowed in XML 1.0 text, so it is turned into a space
                ' before the document is loaded.
                xmltxt = xmltxt.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try


                Dim doc As XmlDocument = New XmlDocument()

                Try
                    ' The text is parsed from memory first. If that throws, GetNewXMLFile gets the
                    ' same text and the file test_Db.XML under pfFolderPath is loaded instead. A
                    ' failure there too goes to the outer catch, which records the ledger in
                    ' NoRecord_All.
                    doc.Load(New System.IO.StringReader(xmltxt))


                Catch ex As Exception
                    Call GetNewXMLFile(xmltxt)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    xmltxt = xmltxt.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' The absolute path /ENVELOPE matches only the root element when it is named
                ' ENVELOPE. The loop below therefore runs once, or not at all if the root has
                ' another name.
                Dim nodes1 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                ' These parallel lists are created fresh for each ledger, and each holds one field
                ' per voucher in document order. The row loop pairs them by position, so a row's
                ' cells belong to one voucher only when every voucher gives exactly one element of
                ' each kind.
                Dim Date_ As String = Nothing
                Dim Date_ArrayList As New ArrayList
                Dim LedgerName As String = Nothing
                Dim _LedgerName As New ArrayList
                Dim VoucherType As String = Nothing
                Dim _VoucherType As New ArrayList
                Dim VoucherNumber As String = Nothing
                Dim _VoucherNumber As New ArrayList
                Dim DrAmount As String = Nothing
                Dim DrAmount_ArrayList As New ArrayList
                Dim CrAmount As String = Nothing
                Dim CrAmount_ArrayList As New ArrayList

                For Each node5 As System.Xml.XmlNode In nodes1

                    Dim Row_Indx As Integer = 0

                    ' SelectNodes with a bare element name reads only direct children of ENVELOPE,
                    ' so the reply is read as a flat run of sibling elements.
                    Dim node32 As XmlNodeList = node5.SelectNodes("DSPVCHDATE")

                    For Each node4 As System.Xml.XmlNode In node32

                        Try


                            Date_ = node4.InnerText

                            ' The date is kept in the grid wrapped as CDate('...') text. The
                            ' wrapper is stripped from column A of the sheet after pasting.
                            Date_ = "CDate('" & Date_ & "')"

                            Date_ArrayList.Add(Date_)

                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodes5 As XmlNodeList = node5.SelectNodes("DSPVCHLEDACCOUNT")

                    For Each node2 As System.Xml.XmlNode In nodes5

                        Try
                            LedgerName = node2.InnerText

                            _LedgerName.Add(LedgerName)

                        Catch ex As Exception

                        End Try

                    Next


                    Dim nodes6 As XmlNodeList = node5.SelectNodes("DSPVCHTYPE")

                    For Each node3 As System.Xml.XmlNode In nodes6

                        Try

                            ' An empty voucher type is stored as -, so that entry's type cell is
                            ' not left blank.
                            If node3.InnerText <> "" Then
                                VoucherType = node3.InnerText

                            Else
                                VoucherType = "-"
                            End If

                            _VoucherType.Add(VoucherType)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodes10 As XmlNodeList = node5.SelectNodes("DSPEXPLVCHNUMBER")

                    For Each node4 As System.Xml.XmlNode In nodes10

                        Try

                            If node4.InnerText <> "" Then

                                VoucherNumber = node4.InnerText
                                ' Removes the first six characters, trims spaces, then drops the
                                ' last character: ABCDEF 42X gives " 42X", then 42X, then 42. Text
                                ' too short for these steps throws, and the catch adds nothing for
                                ' that node, so this list comes out shorter than the others.
                                VoucherNumber = VoucherNumber.Remove(0, 6)
                                VoucherNumber = VoucherNumber.Trim
                                VoucherNumber = VoucherNumber.Remove(VoucherNumber.Length - 1)

                            Else
                                VoucherNumber = "-"
                            End If

                            _VoucherNumber.Add(VoucherNumber)
                        Catch ex As Exception

                        End Try

                    Next


                    Dim nodes7 As XmlNodeList = node5.SelectNodes("DSPVCHDRAMT")

                    For Each node33 As System.Xml.XmlNode In nodes7

                        Try

                            DrAmount = node33.InnerText
                            ' Every minus sign is stripped from debit amounts, so -1500.00 becomes
                            ' 1500.00. Credit amounts below are kept as received.
                            DrAmount = DrAmount.Replace("-", "")

                            DrAmount_ArrayList.Add(DrAmount)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodes8 As XmlNodeList = node5.SelectNodes("DSPVCHCRAMT")
                    For Each node As System.Xml.XmlNode In nodes8
                        Try

                            CrAmount = node.InnerText

                            CrAmount_ArrayList.Add(CrAmount)

                        Catch ex As Exception

                        End Try
                    Next

                    ' One grid row is added per date node. Where another list is shorter, indexing
                    ' past its end throws, and the catch leaves that cell empty.
                    For i As Integer = 0 To (node32.Count - 1)

                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = Date_ArrayList(i)
                        Catch ex As Exception

                        End Try

                        Try

                            ' Only the &amp; and &quot; escapes are undone for display. Numeric
                            ' references such as &#194; stay in column B as written.
                            Ledger = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try

                        Try
                            ' Column C gets the account name read from the voucher entry, while
                            ' column B repeats the ticked ledger's name on every row.
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = _LedgerName(i)
                        Catch ex As Exception

                        End Try


                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = _VoucherType(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = _VoucherNumber(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DrAmount_ArrayList(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = CrAmount_ArrayList(i)
                        Catch ex As Exception

                        End Try

                    Next

                Next

            Catch ex As Exception
                ' Any exception that escapes the parse block records this ledger in NoRecord_All.
                ' The name is recorded in escaped form unless the row loop had already reverted
                ' &amp;.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try

        Next


        ' When no ledger produced any row, including when every reply was an empty envelope, a
        ' single placeholder sheet is made and the method exits early.
        If DGV_LedVch_Summary.RowCount = 0 Then

            EndProgressBar()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
            (Type.Missing, _
              Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            ' NAMING SHEET

            Dim Sht_GFName As String = GFName
            Try
                ' The sheet is named Vch_ followed by what ListOfSheetNames returns for GFName. If
                ' Excel rejects the name, for example because it is over 31 characters or already
                ' in use, the catch leaves the default sheet name.
                SheetFileName = ListOfSheetNames(Sht_GFName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" _
                & SheetFileName

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' Setting FormulaR1C1 to plain text writes that text as the cell's value.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True

            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

            Try
                ' The fallback file written by GetNewXMLFile is removed here because this path
                ' exits before the clean-up at the end.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Exit Sub
        End If


        ' Validation is reset after the loop, so the check further down does not see the flag left
        ' by the last ledger processed.
        Validation = "No"

        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
          (Type.Missing, _
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

        ' NAMING SHEET

        Dim Vch_GFName As String = GFName
        '''''''''''''''''''HORMONISE_NAMING SHEET'''''''''''''''''''''''
        Try
            SheetFileName = ListOfSheetNames(Vch_GFName)
            Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" _
            & SheetFileName

        Catch ex As Exception

        End Try

        Try
            Delimiters()
        Catch ex As Exception

        End Try

        ' Headers
        Dim Col_Indx As Integer = 0
        ' Row 1 gets the grid's header texts, one per column, in the grid's column order.
        For Col_Indx = 0 To (DGV_LedVch_Summary.Columns.Count - 1)

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col_Indx + 1) = _
            DGV_LedVch_Summary.Columns(Col_Indx).HeaderText.ToString()

        Next

        Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
        Dim misValue As Object = System.Reflection.Missing.Value

        With xlWorkSheet
            .Range("A1", misValue).EntireRow.Font.Bold = True

            ' The grid content, without headers, is copied to the clipboard as tab-separated
            ' Unicode text and pasted starting at A2. The target range ends at row RowCount + 1
            ' because row 1 holds the headers, so 120 grid rows fill A2 down to row 121, ending at
            ' the column letter ConvertToLetter gives for the column count.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Me.DGV_LedVch_Summary.SelectAll()

            Dim copyContent As String
            copyContent = TryCast(Me.DGV_LedVch_Summary.GetClipboardContent().
                GetData(DataFormats.UnicodeText), String)

            System.Windows.Forms.Clipboard.SetText(copyContent,
                TextDataFormat.UnicodeText)

            .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & DGV_LedVch_Summary.RowCount + 1, misValue).Select()
            .Paste()
            System.Windows.Forms.Clipboard.Clear()
        End With

        releaseObject1(xlWorkSheet)

        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

        ' Selecting row 2 before setting FreezePanes freezes everything above it, so the header
        ' row stays in view while scrolling.
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow().FreezePanes = True

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

        ' Each used column is checked after AutoFit. Any column wider than 80 is capped at 80 with
        ' text wrapping turned on, so long values do not stretch the sheet.
        For j As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()

            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
            End If

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()

        Next

        Call FreezeHeaderRow()

        ' Exits before the text and layout fixes below when there are no rows or Validation reads
        ' Yes.
        If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
            Exit Sub
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = False

        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
        ' Two partial-match replaces on column A remove the CDate(' prefix and then the ') suffix,
        ' leaving the bare date text from the reply.
        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart,
        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart,
        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        Try
            HormoniseColName()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Try

            ' Column A (dates) is right aligned, B to D (ticked ledger, account, voucher type) are
            ' left aligned, and E to G (voucher number, debit, credit) are right aligned,
            ' following the grid's cell order.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()

            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()

            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()

            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
            ' F and G hold the debit and credit amounts from cells 5 and 6 of each grid row, and
            ' they get the Comma number style.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()

            ' The header row is set back to left alignment, replacing the centring applied
            ' earlier.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try

        Try
            ' Rows whose voucher type cell in column D is blank are deleted. SpecialCells throws
            ' when it finds no blank cells, and the catch absorbs that.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' The sort is set on the sheet named by LedgerName1, with keys on column A, then D,
            ' then E, all ascending, and row 1 treated as a header. The key and range references
            ' go through Application.Range and so refer to the active sheet. If LedgerName1 names
            ' no sheet, the catch skips the sort.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range(("A2:A1048576"), Type.Missing), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending,
            DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range(("D2:D1048576"), Type.Missing), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending,
            DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range(("E2:E1048576"), Type.Missing), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending,
            DataOption:=XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                ' SetRange covers the whole grid of the sheet from A1 to the last Excel cell, so
                ' every column moves with its row.
                .SetRange(Globals.ThisAddIn.Application.Range(("A1:XFD1048576"), Type.Missing))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception

        End Try

        Try

            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False

                ' ActShtName records the data sheet's name just before AddingParentAndPrimaryGroup
                ' runs.
                ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                AddingParentAndPrimaryGroup()

            End If

        Catch ex As Exception

        End Try

        ' When primary groups are not wanted, row 1 is searched for the whole header text
        ' CorrLN_PrimaryGroup and then LN_PrimaryGroup, and each found column is deleted. If a
        ' header is absent, Find returns Nothing and the Select call throws, so the catch leaves
        ' the sheet unchanged.
        If Chk_PrimaryGroup.Checked = False Then
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
           LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
           SearchFormat:=False).Select()

                Dim strAddress4 As String = Globals.ThisAddIn.Application.Selection.Address

                ' The text REMOVEALPHA returns for the found cell's address is used as both ends
                ' of the column range passed to Columns.
                strAddress4 = REMOVEALPHA(strAddress4)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress4 & ":" & strAddress4 & "").Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' This search starts again from row 1 after the first deletion, so the shift in
                ' column positions does not affect it.
                Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
           LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
           SearchFormat:=False).Select()

                Dim strAddress2 As String = Globals.ThisAddIn.Application.Selection.Address

                strAddress2 = REMOVEALPHA(strAddress2)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress2 & ":" & strAddress2 & "").Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception

            End Try
        End If

        ' The same header search and column delete runs for CorrLN_Parent and LN_Parent when
        ' Chk_Parent is unchecked.
        If Chk_Parent.Checked = False Then
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
           LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
           SearchFormat:=False).Select()

                Dim strAddress3 As String = Globals.ThisAddIn.Application.Selection.Address

                strAddress3 = REMOVEALPHA(strAddress3)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress3 & ":" & strAddress3 & "").Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
           LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False,
           SearchFormat:=False).Select()

                Dim strAddress1 As String = Globals.ThisAddIn.Application.Selection.Address

                strAddress1 = REMOVEALPHA(strAddress1)

                Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress1 & ":" & strAddress1 & "").Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
        End If

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments toggles filter arrows on the region around A1, which
            ' here is the header row of the pasted data.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try


        Try
            ' The fallback file from GetNewXMLFile is deleted once the whole run is finished,
            ' after every ledger has been processed.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
