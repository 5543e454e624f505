' Extracts, for every checked ledger in Chlb_ColumnarRev, its vouchers for the picked date range
' and its opening and closing balances, and lays them out on one worksheet that is then grouped
' and sorted. The first loop escapes each name into an XML export request, sends it with
' Response_TallyRequest, parses the reply into parallel lists and fills DGV_LedVch_RevColumnar,
' whose rows are then pasted into a new "Vch_" sheet through the clipboard. The second loop
' queries each ledger over ADODB, stages the two balance rows on a scratch sheet, reshapes them to
' the voucher layout and appends them to that "Vch_" sheet. The voucher pass must run first,
' because SheetFileName, which names that sheet, is set only once the grid has rows. Form-level
' fields such as Ledger, Validation, SheetFileName, TblName and cDs carry state between the steps,
' and most Excel calls act on whichever sheet is active, so the order of the Select calls matters.
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_PF.processThread
Imports Microsoft.Office.Tools.Excel
Imports System.Xml
Imports System.ComponentModel.TypeDescriptor
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    '--------------- Revenue----------------'

    Private Sub ExtractTab_Code4Revenue()
        ' Screen updating is off so the many Select calls below do not redraw the window. Alerts
        ' are off so the later deletions of the scratch sheets and of the source sheet run without
        ' a confirmation prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim output As String = Nothing ''2 Nov 2021
        ' RequestXML is cleared at the start, so no request text from an earlier run is present
        ' before the first ledger's request is built below.
        RequestXML = Nothing ''2 Nov 2021
        Try
            STartProgressBar()
            ' The ledger list is loaded and SelectAll is run on it before extraction. The check
            ' that follows still guards the case where the list comes back empty or has nothing
            ' checked.
            Col_LoadLedger4Revenue()
            SelectAll(Chlb_ColumnarRev)

            Try
                ''-----Is one checked or not?------
                Dim _ischkd As Integer = 0
                ' Any single checked item sets the flag to 1. An empty list, or one with nothing
                ' checked, leaves it at 0 and ends the method with a prompt before any request is
                ' sent. Errors inside this check are swallowed by the empty Catch, and extraction
                ' then goes ahead.
                For i = 0 To Chlb_ColumnarRev.Items.Count - 1
                    If Chlb_ColumnarRev.GetItemChecked(i) Then
                        _ischkd = 1
                    End If
                Next
                If _ischkd <> 1 Then
                    EndProgressBar()
                    MessageBox.Show("Please Enter/ Select a ledger name", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ''----------------------------------'
            Catch ex As Exception

            End Try
            WINCER_PF.processThread.Show("Extracting the Results...Please wait...")
            ' Each checked item yields one request and, if the reply has vouchers, its rows in the
            ' grid. Ledger is a form field: it is overwritten here for every item and rewritten
            ' again by the balance loop further down.
            For Each item In Chlb_ColumnarRev.CheckedItems
                Ledger = item.ToString


                ' The name is placed inside LEDGERNAME in the XML request at 236, so "&" must
                ' become "&amp;" for the request to be well-formed. Each check below runs in turn,
                ' so every listed character is handled: "Côté & Co" becomes "C&#244;té &amp; Co".
                ' Characters not listed here pass through unchanged.
                If Ledger.Contains("&") Then
                    ' Escaping "&" has to come before every other replacement, because each later
                    ' step inserts text that starts with "&". If it ran afterwards, "&#244;" would
                    ' become "&amp;#244;" and the name sent would no longer match the ledger.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("'") Then
                    Try
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("""") Then
                    Try
                        ' Double quotes and angle brackets are escaped in the name. The escapes
                        ' are undone before the name is written to the grid.
                        Ledger = Ledger.Replace("""", "&quot;")
                    Catch ex As Exception

                    End Try
                End If
                ' This runs unconditionally, and a name without angle brackets comes back
                ' unchanged. For example, "A<B>" becomes "A&lt;B&gt;". A name that literally
                ' contains "&lt;" was already turned into "&amp;lt;" above, so it survives the
                ' round trip.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                ' Each circumflex letter below is replaced by a decimal numeric character
                ' reference whose number is the letter's Unicode code point, shown in the trailing
                ' comment. The request therefore carries these letters as plain ASCII text. The
                ' Contains guard only skips a Replace that would change nothing.
                If Ledger.Contains("Â") Then'#194;
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĉ") Then'#264;
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ê") Then'#202;
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĝ") Then'#284;
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĥ") Then'#292;
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Î") Then'#206;
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ĵ") Then'#308;
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ô") Then'#212;
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŝ") Then'#348;
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Û") Then'#219;
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŵ") Then'#372;
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ŷ") Then'#374;
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("Ẑ") Then'#7824;
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("â") Then'#226;
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĉ") Then'#265;
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ê") Then'#234;
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĝ") Then'#285;
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĥ") Then'#293;
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("î") Then'#238;
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ĵ") Then'#309;
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ô") Then'#244;
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŝ") Then'#349;
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("û") Then'#251;
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŵ") Then'#373;
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ŷ") Then'#375;
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains("ẑ") Then'#7825;
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger

                End If
                ' SelectedLedgerName receives the escaped form, with the entities still in it, not
                ' the name as shown in the list.
                SelectedLedgerName = Ledger
                '' Insert Ledger name into the tally request 
                Try
                    ''----------Export For Opening Balance-added 1 invoice description-----------------'
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :No</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    output = Nothing
                    ' output is reset first so that, if Response_TallyRequest throws, output stays
                    ' Nothing for this ledger rather than holding the previous ledger's reply.
                    output = Response_TallyRequest()

                    ' The response is decoded with the same character that was escaped into the
                    ' request. Every "?" and every U+FFFD replacement character anywhere in the
                    ' response becomes that character, not only those within the ledger name. Only
                    ' the first one found is restored.
                    If Ledger.Contains("&#194;") Then
                        Try
                            output = output.Replace("?", "Â")

                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Â")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            output = output.Replace("?", "Ĉ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Ĉ")

                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            output = output.Replace("?", "Ê")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Ê")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            output = output.Replace("?", "Ĝ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Ĝ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            output = output.Replace("?", "Ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            output = output.Replace("�", "Ĥ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            output = output.Replace("?", "Î")
                        Catch ex As Exception

                        End Try
                        Try
                            output = output.Replace("�", "Î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            output = output.Replace("?", "Ĵ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Ĵ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            output = output.Replace("?", "Ô")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Ô")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            output = output.Replace("?", "Ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            output = output.Replace("�", "Ŝ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            output = output.Replace("?", "Û")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Û")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            output = output.Replace("?", "Ŵ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Ŵ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            output = output.Replace("?", "Ŷ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Ŷ")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            output = output.Replace("?", "Ẑ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "Ẑ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        Try
                            output = output.Replace("?", "â")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "â")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            output = output.Replace("?", "ĉ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            output = output.Replace("?", "ê")
                        Catch ex As Exception

                        End Try
                        Try
                            output = output.Replace("�", "ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            output = output.Replace("?", "ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            output = output.Replace("�", "ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            output = output.Replace("?", "ĥ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "ĥ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            output = output.Replace("?", "î")
                        Catch ex As Exception

                        End Try
                        Try
                            output = output.Replace("�", "î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            output = output.Replace("?", "ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            output = output.Replace("�", "ĵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            output = output.Replace("?", "ô")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "ô")
                        Catch ex As Exception

                        End Try

                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            output = output.Replace("?", "ŝ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            output = output.Replace("?", "û")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            output = output.Replace("?", "ŵ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "ŵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            output = output.Replace("?", "ŷ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            output = output.Replace("?", "ẑ")
                        Catch ex As Exception

                        End Try

                        Try
                            output = output.Replace("�", "ẑ")
                        Catch ex As Exception

                        End Try
                    Else
                        ' When the name has no escaped circumflex letter, every "?" in the reply
                        ' is deleted instead, so a narration "Paid?" becomes "Paid". Replacement
                        ' characters (U+FFFD) are left in place in this branch.
                        output = output.Replace("?", "")
                    End If

                    ' A bare envelope means the range has no vouchers for this ledger. Validation
                    ' is set to "Yes" and is cleared again once the voucher sheet is created.
                    If output.Contains("<ENVELOPE></ENVELOPE>") Then
                        Validation = "Yes"
                        ' Continue For skips the clipboard, scratch-sheet and grid steps, so this
                        ' ledger adds no rows. It is not added to NoRecord_All here; it is listed
                        ' there only if no ledger at all produces rows.
                        Continue For
                    Else
                        Try
                            ' HttpReplace runs here and again right after this Try, so a non-empty
                            ' reply goes through it twice. A bare envelope reaches neither call.
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    End If

                Catch ex As Exception
                    ' After this message the loop does not stop. It goes on with output still
                    ' Nothing, and each step below runs with that value inside its own Try.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                End Try


                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Dim RequestFileName As String = Nothing

                RequestFileName = RTxt_XML1.Text

                ' From here on, RequestFileName holds the reply text, not a file name. The
                ' clean-up below edits it and hands the result back to output.
                RequestFileName = output
                ' Clipboard.SetText throws on a null or empty string, so it is skipped for an
                ' empty reply.
                If Not String.IsNullOrEmpty(RequestFileName) Then System.Windows.Forms.Clipboard.SetText(RequestFileName)
                ' Worksheets.Add with only the After argument places a new sheet after the active
                ' one and makes it active. It is the same sheet that ActiveSheet.Delete removes
                ' further down, so each ledger adds and removes one sheet.
                Dim Atemp = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Try
                    Try
                        ' CR and LF each become one space, so a CR LF pair turns into two spaces.
                        ' With four spaces of indentation after it, the gap is six spaces, which
                        ' is exactly what the narration pattern below looks for. The tag patterns
                        ' can then match across what used to be line breaks.
                        RequestFileName = RequestFileName.Replace(vbCr, " ")

                    Catch ex As Exception

                    End Try

                    Try
                        RequestFileName = RequestFileName.Replace(vbLf, " ")

                    Catch ex As Exception

                    End Try

                    ' An empty date element would still be picked up as a DSPVCHDATE node, and
                    ' every date node creates a grid row. Empty ones are therefore removed here,
                    ' before parsing.
                    If RequestFileName.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        RequestFileName = RequestFileName.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If
                    ' An empty narration element is placed after every credit-amount closing tag.
                    ' Each credit amount then has a VCHLEDNARREXPLOSION node even when the reply
                    ' had none, which keeps the narration list in step, index by index, with the
                    ' other lists.
                    If RequestFileName.Contains("</DSPVCHCRAMT>") Then
                        RequestFileName = RequestFileName.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If

                    ' Where the reply already had a narration after the credit amount, the empty
                    ' pair just inserted is taken out again. For example, "</DSPVCHCRAMT>
                    ' <VCHLEDNARREXPLOSION>Rent" gains the empty pair above and is restored here
                    ' to its original text. Only a gap of exactly six spaces is matched; with any
                    ' other gap both elements remain.
                    If RequestFileName.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        RequestFileName = RequestFileName.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception

                End Try

                output = RequestFileName
                ''-------Replace Some Unwanted Characters-----
                ''Remove any quotes """" with ""
                Try
                    ' Literal double quotes are removed everywhere in the reply. The encoded form
                    ' "&quot;" is not touched here; the regex further down drops it.
                    output = output.Replace("""", "").Trim()
                Catch ex As Exception

                End Try

                Try
                    ' Clears the reply text that was put on the clipboard above.
                    Clipboard.Clear()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The active sheet at this point is the one added by Worksheets.Add above.
                    ' DisplayAlerts is set to False again just before, so the deletion does not
                    ' ask for confirmation.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete()

                Catch ex As Exception

                End Try

                EndProgressBar()
                ' The message shows Ledger in its escaped form, so a name containing "&" appears
                ' with "&amp;" in it.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ''----------------'
                If output = Nothing Then
                    EndProgressBar()
                Else

                    Try
                        Dim _Str As String = output
                        ' The CR+LF pair is listed first so it is removed as one match. Encoded
                        ' line breaks and &quot; are dropped so narration text carries no line
                        ' breaks into the grid.
                        Dim rx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        Dim filteredString = rx.Replace(_Str, "")
                        output = filteredString
                    Catch ex As Exception

                    End Try

                End If
                '-------------------------------------'
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the text if it stayed. It is replaced with a
                    ' space.
                    output = output.Replace(Chr(5), " ") ''- replace Invalid Character 5
                Catch ex As Exception

                End Try

                ''---9- Dec 2021--------''
                Try
                    Dim xmldoc As New XmlDocument
                    Dim xmlnode As XmlNodeList
                    ' If the string does not parse, the fallback loads the fixed test_Db.XML file
                    ' after GetNewXMLFile(output). That file is only deleted at 1059, in the
                    ' branch where rows exist.
                    Try

                        Dim strTempStr As New IO.StringReader(output)
                        ' Loading from a StringReader parses the cleaned reply directly, and a
                        ' parse error sends control to the fallback in the Catch. If that load
                        ' fails as well, the outer Catch lists the ledger in NoRecord_All.
                        xmldoc.Load(strTempStr)
                    Catch ex As Exception

                        GetNewXMLFile(output)
                        xmldoc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")

                    End Try
                    Try
                        output = output.Replace("&amp:", "&")
                    Catch ex As Exception

                    End Try

                    '*****************************'

                    xmlnode = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")

                    Dim Date1 As String = Nothing
                    ' Each field type gets its own flat list, filled in document order. Grid row c
                    ' takes the c-th entry of every list, so the rows only line up when each
                    ' voucher contributes exactly one node of each kind. The lists are declared
                    ' inside the ledger loop, so they start empty for every ledger.
                    Dim ArrList_DSPVCHDATE As New ArrayList
                    Dim _LedAccName As String = Nothing
                    Dim ArrList_DSPACCINFO As New ArrayList
                    Dim VoucherType As String = Nothing
                    Dim ArrList_DSPACCNAME_VGRP As New ArrayList
                    Dim VoucherNumber As String = Nothing
                    Dim ArrList_DSPVOUCHERNO As New ArrayList
                    Dim _DSPVCHDRAMT As String = Nothing
                    Dim ArrList_DSPVCHDRAMT As New ArrayList
                    Dim _DSPVCHCRAMT As String = Nothing
                    Dim ArrList_DSPVCHCRAMT As New ArrayList
                    Dim InvDescription As String = Nothing
                    Dim ArrList_Invoice As New ArrayList

                    ' "/ENVELOPE" is an absolute path to the root element. This loop runs once
                    ' when the root is ENVELOPE and not at all otherwise, in which case the ledger
                    ' adds no rows. The SelectNodes calls inside read only direct children of that
                    ' root.
                    For Each elmnode As XmlNode In xmlnode


                        Dim RowId As Integer = 0
                        ' The number of date nodes fixes how many grid rows this ledger gets. The
                        ' other lists are read by the same index.
                        Dim DateNodes As XmlNodeList = elmnode.SelectNodes("DSPVCHDATE")
                        For Each childnode As XmlNode In DateNodes
                            Try
                                Date1 = childnode.InnerText
                                ' A date text T is stored as "CDate('T')". After pasting, the two
                                ' Replace calls on column A remove the prefix and the suffix
                                ' again, leaving T.
                                Date1 = "CDate('" & Date1 & "')"
                                ArrList_DSPVCHDATE.Add(Date1)
                            Catch ex As Exception

                            End Try

                        Next

                        ' Unlike type, number and narration, an empty account name is kept as an
                        ' empty string rather than "-".
                        For Each childnode As XmlNode In elmnode.SelectNodes("DSPVCHLEDACCOUNT")
                            Try
                                _LedAccName = childnode.InnerText
                                ArrList_DSPACCINFO.Add(_LedAccName)
                            Catch ex As Exception

                            End Try


                        Next


                        For Each childnode As XmlNode In elmnode.SelectNodes("DSPVCHTYPE")
                            Try
                                ' A blank voucher type is stored as "-" so its cell is not empty.
                                ' After pasting, rows whose column D cell is blank are deleted,
                                ' and in the pasted layout the voucher type lands in column D.
                                If childnode.InnerText <> "" Then
                                    VoucherType = childnode.InnerText
                                Else
                                    VoucherType = "-"
                                End If

                                ArrList_DSPACCNAME_VGRP.Add(VoucherType)
                            Catch ex As Exception

                            End Try


                        Next

                        For Each childnode As XmlNode In elmnode.SelectNodes("DSPEXPLVCHNUMBER")
                            Try

                                If childnode.InnerText <> "" Then

                                    VoucherNumber = childnode.InnerText

                                    ' The number text loses its first six characters and then,
                                    ' after trimming, its last one. For example, "ABCDEF 42X"
                                    ' becomes " 42X", then "42X", then "42". A text of six
                                    ' characters or fewer makes Remove throw; the Catch then skips
                                    ' the Add, so this node contributes nothing and every later
                                    ' number moves up one index.
                                    VoucherNumber = VoucherNumber.Remove(0, 6)
                                    VoucherNumber = VoucherNumber.Trim.Remove(VoucherNumber.Trim.Length - 1)
                                Else
                                    VoucherNumber = "-"
                                End If


                                ArrList_DSPVOUCHERNO.Add(VoucherNumber)
                            Catch ex As Exception

                            End Try

                        Next
                        For Each childnode As XmlNode In elmnode.SelectNodes("DSPVCHDRAMT")
                            Try
                                _DSPVCHDRAMT = childnode.InnerText

                                ' Every minus sign is removed from debit amounts, so "-1500.00" is
                                ' stored as "1500.00". Credit amounts below keep their sign.
                                _DSPVCHDRAMT = _DSPVCHDRAMT.Replace("-", "")
                                ArrList_DSPVCHDRAMT.Add(_DSPVCHDRAMT)
                            Catch ex As Exception

                            End Try

                        Next

                        For Each childnode As XmlNode In elmnode.SelectNodes("DSPVCHCRAMT")
                            Try
                                _DSPVCHCRAMT = childnode.InnerText

                                ArrList_DSPVCHCRAMT.Add(_DSPVCHCRAMT)
                            Catch ex As Exception

                            End Try

                        Next
                        Try
                            For Each childnode As XmlNode In elmnode.SelectNodes("VCHLEDNARREXPLOSION")
                                Try

                                    ' A blank narration becomes "-". This includes the empty
                                    ' elements inserted during clean-up, so a voucher without
                                    ' narration shows "-".
                                    If childnode.InnerText <> "" Then

                                        InvDescription = childnode.InnerText

                                    Else
                                        InvDescription = "-"
                                    End If

                                    ArrList_Invoice.Add(InvDescription)
                                Catch ex As Exception

                                End Try


                            Next
                        Catch ex As Exception

                        End Try


                        ' The loop adds one grid row per date node. Each cell is filled in its own
                        ' Try, so a list shorter than the date list leaves that cell empty while
                        ' the row stays. With no date nodes, the loop adds nothing.
                        For c As Integer = 0 To DateNodes.Count - 1
                            ''----Add Ledger Name-------''
                            DGV_LedVch_RevColumnar.Rows.Add()
                            Try
                                DGV_LedVch_RevColumnar.Rows(DGV_LedVch_RevColumnar.RowCount - 1).Cells(0).Value = ArrList_DSPVCHDATE(c)
                            Catch ex As Exception

                            End Try

                            Try
                                ' Numeric character entities and "&amp;" are turned back for the Ledger Name column.
                                Ledger = Regex.Replace(Ledger, "&#(\d+);", Function(mt As Match) ChrW(CInt(mt.Groups(1).Value)).ToString)
                                ' "&amp;" is decoded last so that text which was a literal entity
                                ' before escaping comes back as typed. "A&lt;B" was sent as
                                ' "A&amp;lt;B"; decoding "&lt;" first finds nothing, and then
                                ' "&amp;" gives "A&lt;B" again.
                                Ledger = Ledger.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&amp;", "&")
                                DGV_LedVch_RevColumnar.Rows(DGV_LedVch_RevColumnar.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_RevColumnar.Rows(DGV_LedVch_RevColumnar.RowCount - 1).Cells(2).Value = ArrList_DSPACCINFO(c)
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_RevColumnar.Rows(DGV_LedVch_RevColumnar.RowCount - 1).Cells(3).Value = ArrList_DSPACCNAME_VGRP(c)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_RevColumnar.Rows(DGV_LedVch_RevColumnar.RowCount - 1).Cells(4).Value = ArrList_DSPVOUCHERNO(c)
                            Catch ex As Exception
                            End Try

                            Try
                                DGV_LedVch_RevColumnar.Rows(DGV_LedVch_RevColumnar.RowCount - 1).Cells(5).Value = ArrList_DSPVCHDRAMT(c)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_RevColumnar.Rows(DGV_LedVch_RevColumnar.RowCount - 1).Cells(6).Value = ArrList_DSPVCHCRAMT(c)
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_RevColumnar.Rows(DGV_LedVch_RevColumnar.RowCount - 1).Cells(7).Value = ArrList_Invoice(c)
                            Catch ex As Exception

                            End Try

                            '-------------------------'
                        Next


                    Next

                Catch ex As Exception
                    ' Any failure in this block records the ledger in NoRecord_All, including a
                    ' reply that loads from neither the string nor the file. The loop then moves
                    ' on to the next ledger.
                    NoRecord_All.Add(Ledger)
                    EndProgressBar()
                End Try

            Next
            '''----------------'
            GFName = "Ledger_VoucherRevCol"
            ' With no rows at all, no voucher sheet is created, and the method ends here.
            If DGV_LedVch_RevColumnar.RowCount = 0 Then
                ' Every checked ledger is listed here, including any already added by the
                ' parse-failure branch, so a ledger can appear twice in NoRecord_All.
                For Each NoRecItem In Chlb_ColumnarRev.CheckedItems
                    NoRecord_All.Add(NoRecItem.ToString())
                Next
                Globals.ThisAddIn.Application.ScreenUpdating = True
                EndProgressBar()
                MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                Validation = Nothing

                ' The voucher sheet is added after the active sheet and becomes active. All the
                ' unqualified ActiveSheet calls that follow act on it.
                Dim _ATemp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim _AfileName As String = GFName
                Try

                    SheetFileName = ListOfSheetNames(_AfileName)
                    ' Excel refuses a sheet name that is longer than 31 characters or already in
                    ' use. In that case the Catch absorbs the error and the sheet keeps its
                    ' default name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception

                End Try

                ' Sht2Delete records the name the sheet actually ended up with, whether or not the
                ' rename above worked.
                Sht2Delete = Globals.ThisAddIn.Application.ActiveSheet.Name


                ''---Create Delimiters for Data Validation-------------------------''
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ''-----Horomization Of Column Names---------------'
                ''--Get Heder text from Datagridview-----''

                Dim colix As Integer = 0
                ' Headers go into row 1, one per grid column starting at column A, so the pasted
                ' data must start at row 2.
                For colix = 0 To DGV_LedVch_RevColumnar.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colix + 1) = DGV_LedVch_RevColumnar.Columns(colix).HeaderText.ToString ''added 17 Sep 2022
                Next

                Dim missing As Object = System.Reflection.Missing.Value
                With Globals.ThisAddIn.Application.ActiveSheet
                    Dim rng As Object = .Range("A1", missing)



                    rng.EntireRow.Font.Bold = True
                    ' Header text is left out of the copy because row 1 already holds it.
                    ' GetClipboardContent returns the selected cells as tab-separated text, one
                    ' line per row, which Excel splits into columns when pasted.
                    DGV_LedVch_RevColumnar.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_LedVch_RevColumnar.SelectAll()
                    Dim dataObj As DataObject = DGV_LedVch_RevColumnar.GetClipboardContent()
                    output = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(output, TextDataFormat.UnicodeText)
                    ' The target runs from A2 to the last grid column on row RowCount + 1, because
                    ' row 1 holds the header. With 25 grid rows, it ends on row 26.
                    .Range("A2:" & ConvertToLetter(DGV_LedVch_RevColumnar.ColumnCount) & DGV_LedVch_RevColumnar.RowCount + 1, missing).Select()
                    .paste()
                    Clipboard.Clear()
                End With
                releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ''-------------------------------'
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Dim m As Integer = 0
                ' Any column that autofit makes wider than 80 is cut back to 80 and wrapped, so
                ' long text grows the row height instead. For example, a column autofitted to 120
                ' ends at width 80 with wrapped text.
                For m = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1).select()

                Next
                ''----------------'

            End If

            ' Both branches strip the CDate wrapper. Only the Else branch harmonises headers, sets
            ' alignment, deletes column H, applies the Comma style, drops blank-D rows and deletes
            ' test_Db.XML. A created voucher sheet always takes the Else branch.
            If DGV_LedVch_RevColumnar.RowCount = 0 Or Validation = "Yes" Then
                Try
                    ''- Remove CDate(' ')  -''
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try
            Else
                ''- Remove CDate(' ')  -''
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Column A holds the wrapped date texts from the XML loop. The first Replace
                ' removes the "CDate('" prefix and the second removes the "')" suffix, in that
                ' order, both as partial matches.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ''---------------'

                Try
                    HormoniseColName()
                Catch ex As Exception

                End Try

                '' ---Header Formattion--'

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Called without arguments, Range.AutoFilter toggles the filter arrows on the
                    ' current region. It therefore turns them on only if the sheet has none yet.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                Try
                    ' Each Range is selected and widened to whole columns before the alignment is
                    ' set, so the row in the address does not limit it. Columns A and D to F end
                    ' up right-aligned, and B, C and G left-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Catch ex As Exception

                End Try

                '--- Delete Column H:
                Try
                    ' Column H is where grid cell 7, filled from the narration list, landed when
                    ' the grid was pasted.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    ' Columns F and G hold the debit and credit amounts from grid cells 5 and 6.
                    ' The built-in Comma style shows them as numbers with thousand separators.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try


                '' -- Added 31 Oct 2022--'''

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Catch ex As Exception

                End Try

                '--- Delete the rows whose cell in column D is empty --
                Try
                    ' Only cells within the used range are examined. SpecialCells throws when it
                    ' finds no blank cell, and the Catch absorbs that, so a sheet with no blank D
                    ' cells is left unchanged.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).entirerow.delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                '' Delete Temp XML file
                Try
                    ' Removes test_Db.XML, the file the parse fallback loads, once the voucher
                    ' rows are on the sheet.
                    If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                Catch ex As Exception

                End Try

            End If
            ''----------------'

            ''-----Insert the basic details of the visible sheet-----
            Dim rowCount1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
            Dim st As String
            Dim en As String
            st = Trim(Txt_StartingPeriod.Text)
            en = Trim(Txt_EndingPeriod.Text)

            ' The balance pass runs over the same checked items as the voucher pass, including
            ' ledgers that produced no vouchers. Those ledgers therefore still get opening and
            ' closing rows on the voucher sheet.
            For Each item In Chlb_ColumnarRev.CheckedItems

                ' Ledger is reset to the raw name from the list, so none of the XML escaping
                ' applies to the ODBC query.
                Ledger = item.ToString
                Dim sLPeriod As String = Nothing
                Dim eBPeriod As String = Nothing
                ' The period text becomes a SQL string literal with any single quote doubled, so
                ' "x'y" gives "'x''y'". The Date column it fills is overwritten later with
                ' StartDate1. The seven columns (Date, Ledger Name, VrcType, VrcNo, balance,
                ' Debit, Credit) are reshaped further down to match the voucher sheet's layout.
                sLPeriod = "'" & Txt_StartingPeriod.Text.Replace("'", "''") & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit" ''' the $Name gives the name of the ledger(Query engine) - of the ledger, prefix with dollar . $OpeningBalance,$_ClosingBalance is in the ledger 

                ' The closing row has the same shape as the opening row, with 'CB' and the closing
                ' balance. Its Date column is later overwritten with EndDate1.
                eBPeriod = "'" & Txt_EndingPeriod.Text.Replace("'", "''") & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit" '''


                Dim cn As Object = Nothing
                Dim cm As Object = Nothing
                Try
                    STartProgressBar()

                    ''-----Hook on to the Tally Application------

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. An ODBC DSN
                        ' has to match the process bitness, so each case opens its own DSN.
                        If IntPtr.Size = 4 Then
                            cn = CreateObject("ADODB.Connection")
                            cn.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            cn = CreateObject("ADODB.Connection")
                            cn.Open("DSN=TallyODBC64_9000;")
                        End If

                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        ' A failed connection ends the whole method here. The remaining ledgers,
                        ' the grouping and the sorting are skipped, and the voucher sheet stays as
                        ' built so far.
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try


                    Dim cLIndex As Integer = 1
                    ''----------------'
                    Try
                        ' Periods and commas in the name are turned into spaces before it goes
                        ' into the $Name filter, so "A.B, Ltd" becomes "A B  Ltd".
                        Ledger = Ledger.Replace(".", " ")
                        Ledger = Ledger.Replace(",", " ")

                    Catch ex As Exception

                    End Try

                    Try

                        cm = CreateObject("ADODB.Recordset")
                        ' Cursor location 3 is the ADO client-side cursor, and the Open arguments
                        ' 1 and 3 ask for a keyset cursor with optimistic locking. The name is
                        ' embedded with single quotes doubled, so a name A'B filters on 'A''B'.
                        cm.CursorLocation = 3
                        cm.Open("Select " + sLPeriod + " from  Ledger Where $Name = '" + Ledger.Replace("'", "''") + "'", cn, 1, 3)

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CloseAdoObject(cm)
                        CloseAdoObject(cn)
                        Exit Sub
                    End Try

                    ''-----

                    ''---- Insert the details---

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    ' Sheets.Add with no arguments puts the new sheet before the active one and
                    ' makes it active. It serves only as the staging sheet for this ledger's two
                    ' balance rows and is deleted once they are copied.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                        TblName = "TrailBalance"
                    Catch ex As Exception
                        ' If "TrailBalance" already exists, the current second is appended, giving
                        ' a name such as "TrailBalance_7". TblName keeps the chosen name so the
                        ' sheet can be deleted later. If that name is also taken, the exception
                        ' leaves this Catch and reaches the outer handler, which skips this
                        ' ledger.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance_" & Now.Second

                        TblName = "TrailBalance_" & Now.Second
                    End Try


                    '''----

                    Try
                        Delimiters() ''--Create the delimiters for the worksheet
                    Catch ex As Exception

                    End Try

                    With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
                        ' Refresh writes the recordset with its field names in row 1 and the
                        ' opening-balance row beneath them.
                        With .QueryTables.Add(cm, .Range("A1"))
                            .Refresh()
                        End With
                    End With


                    '' --- Re Query in the same spreadsheet

                    '' --Do again to extract the remaining fields ----

                    Try
                        cm = CreateObject("ADODB.Recordset")
                        cm.CursorLocation = 3   ''  cursor /Recordset location
                        cm.Open("Select " + eBPeriod + " from  Ledger Where $Name ='" + Ledger.Replace("'", "''") + "'", cn, 1, 3)

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        CloseAdoObject(cm)
                        CloseAdoObject(cn)
                        Exit Sub
                    End Try

                    ''--- Initialize and Declare  temporary variables
                    Dim slNo As Integer
                    Dim BalSTDate As Date
                    Dim BaLEDDate As Date
                    Dim Row_start As Integer
                    Dim Total As Integer

                    ' Row_start is the first free row. With a header and one opening row, the used
                    ' rows number 2, so the closing query lands at row 3 with its own header and
                    ' its data row at 4.
                    Row_start = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
                        With .QueryTables.Add(cm, .Range("A" & Row_start))
                            cDs = New DataSet
                            .Refresh()
                        End With
                    End With
                    ' Both recordsets have been written to the sheet at this point, so the
                    ' connection is no longer needed for this ledger.
                    cn.Close()
                    cn = Nothing

                    Try
                        BalSTDate = StartDate1
                        BaLEDDate = EndDate1
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Dim Range As Object

                        ' The range runs from A1 to the last filled cell before a gap in row 1,
                        ' which is the header row of the first query table.
                        Range = CType(Globals.ThisAddIn.Application.ActiveSheet, Excel.Worksheet).Range(CType(Globals.ThisAddIn.Application.Selection, Excel.Range), CType(Globals.ThisAddIn.Application.Selection, Excel.Range).End(Excel.XlDirection.xlToRight))
                        Range.Select()


                        ' Field names such as "$OpeningBalance" come from the select list, and
                        ' removing "$" leaves "OpeningBalance". Only that header row is changed.
                        Range.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False) ''-- remove the dollar in all the columns 
                        ''-- Delete the header row of the closing balance query


                        Globals.ThisAddIn.Application.Rows(Row_start & ":" & Row_start).select
                        ' Deleting the closing query's header row moves its data row up to
                        ' Row_start. In the example above, row 3 is deleted and the closing row
                        ' moves from row 4 to row 3.
                        Globals.ThisAddIn.Application.Selection.entirerow.delete(Excel.XlDirection.xlUp)

                        Total = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                        slNo = 2
                        ' Rows above Row_start are opening rows and get StartDate1 in column A;
                        ' rows from Row_start on are closing rows and get EndDate1. With Row_start
                        ' 3 and Total 3, row 2 gets the start date and row 3 the end date.
                        For slNo = 2 To Total
                            If Not slNo >= Row_start Then
                                Globals.ThisAddIn.Application.Cells(slNo, 1).value = BalSTDate '' OB
                            Else
                                Globals.ThisAddIn.Application.Cells(slNo, 1).value = BaLEDDate '' CB
                            End If


                            Try
                                ' The signed balance in column 5 is split by sign. A value above
                                ' zero goes to column 7 (Credit) with 0 in column 6; otherwise its
                                ' absolute value goes to column 6 (Debit) with 0 in column 7. So
                                ' 5000 gives Debit 0 and Credit 5000, -3000 gives Debit 3000 and
                                ' Credit 0, and 0 gives 0 in both.
                                If Globals.ThisAddIn.Application.Cells(slNo, 5).value > 0 Then
                                    '' Write value in 7th column 
                                    Globals.ThisAddIn.Application.Cells(slNo, 7).value = Globals.ThisAddIn.Application.Cells(slNo, 5).value

                                    Globals.ThisAddIn.Application.Cells(slNo, 6).value = 0
                                Else
                                    Globals.ThisAddIn.Application.Cells(slNo, 7).value = 0
                                    Globals.ThisAddIn.Application.Cells(slNo, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(slNo, 5).value)
                                End If
                            Catch ex As Exception

                            End Try

                        Next

                        ''--Delete Column 5
                        Globals.ThisAddIn.Application.ActiveSheet.columns(5).EntireColumn.Delete
                        ' Removing the balance column and then inserting an empty column C gives
                        ' Date, Ledger Name, blank, VrcType, VrcNo, Debit, Credit. These are the
                        ' same positions as on the voucher sheet, so after pasting, the type is in
                        ' D and the amounts are in F and G.
                        Globals.ThisAddIn.Application.ActiveSheet.columns(3).EntireColumn.Insert()


                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        ''-------------------------------'
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                        Dim tbAddress As String

                        tbAddress = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        ' UsedRange.Address is absolute, for example "$A$1:$G$3". Swapping the
                        ' start for "$A$2" gives "$A$2:$G$3", which is the data rows without the
                        ' header. This relies on the used range starting at A1.
                        tbAddress = tbAddress.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(tbAddress).select()

                        ''------------------------------------------------

                        '''---Sorting
                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                .SortFields.Clear()
                                ' The sort key is the second column of the selection, the ledger
                                ' name.
                                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                .SetRange(Globals.ThisAddIn.Application.Selection)
                                .Apply()
                            End With
                        Catch ex As Exception

                        End Try
                        ''------------------------------------'

                        ''-----------------------------------------------
                        Globals.ThisAddIn.Application.cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.range(tbAddress).select()
                        ' Only the data rows are copied, so the paste on the voucher sheet adds no
                        ' second header.
                        Globals.ThisAddIn.Application.Selection.Copy() ''Copy to paste - 11 Nov 2021''
                        '' Paste below the required sheet
                        Try
                            Globals.ThisAddIn.Application.Sheets("Vch_" & SheetFileName).Select()
                        Catch ex As Exception

                        End Try



                        ' rowCount1 is taken again for each ledger as the voucher sheet's used
                        ' rows plus one.
                        rowCount1 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                        ' The paste goes to the first free row, so with 26 used rows it starts at
                        ' A27.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowCount1 & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()

                        tbAddress = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        tbAddress = tbAddress.Replace("$A$1", "$A$2")
                        ' The same address trick as on the staging sheet now covers the voucher
                        ' rows and the pasted balance rows together. The sort below therefore
                        ' reorders both by ledger name.
                        Globals.ThisAddIn.Application.ActiveSheet.range(tbAddress).select()
                        '''---Sorting
                        Try
                            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                .SortFields.Clear()
                                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                .SetRange(Globals.ThisAddIn.Application.Selection)
                                .Apply()
                            End With
                        Catch ex As Exception

                        End Try
                        ''------------------------------------'
                        Dim Col As String
                        Col = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                        Col = Col.Replace("$", "")
                        Dim mySplit() As String = Col.Split(":")



                        ''---- Paste special in another sheet V


                        Try
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Vch_" & SheetFileName).Sort.SortFields.Clear()

                            ' Application.Range resolves against the active sheet, so these keys
                            ' belong to the Vch_ sheet only while it is active.
                            ' 1048576 is the last row and XFD the last column of an xlsx sheet.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Vch_" & SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"),
             SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
            Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Vch_" & SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"),
             SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
            Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

                            ' The sort range covers every cell of the sheet and Header is xlYes,
                            ' so row 1 stays on top while column A, and then column D, order the
                            ' rest.
                            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("Vch_" & SheetFileName).Sort
                                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                                .MatchCase = False
                                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                                .Apply()
                            End With

                        Catch ex As Exception

                        End Try

                        Try

                            ' A2's format is pasted over all of column A, including A1, so every
                            ' date cell takes the format of the first data row.
                            Globals.ThisAddIn.Application.Range("A2").Select()

                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteFormats, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                    SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Globals.ThisAddIn.Application.Range("A2").Select()

                        Catch ex As Exception

                        End Try

                        ' The staging sheet is deleted only after its rows have been pasted.
                        ' Alerts are still off, so no prompt appears.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()

                        ''--------------------'
                        Globals.ThisAddIn.Application.Sheets("Vch_" & SheetFileName).Select()
                        Globals.ThisAddIn.Application.cells(1, 1).select
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            ' Columns A, D, E and F are right-aligned again, because the pasted
                            ' rows bring the left alignment set on the staging sheet's used range.
                            Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()

                            Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()

                            Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()

                            Globals.ThisAddIn.Application.Selection.horizontalalignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Catch ex As Exception

                        End Try

                        Try
                            ' Row 1 is bolded again because the format paste into column A also
                            ' overwrote A1 with A2's format.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).entirerow.font.bold = True
                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                            ' The Comma style is reapplied to F and G so that the pasted balance
                            ' rows get it too.
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                Catch ex As Exception
                    ' A failure anywhere in this ledger's balance steps closes the ADO objects,
                    ' and the loop moves on to the next ledger.
                    EndProgressBar()
                    CloseAdoObject(cm)
                    CloseAdoObject(cn)
                End Try
            Next


            ''------------------------------'
            Try
                ''-- Delete Empty Columns-- 
                EndProgressBar()
                Del_EmpCol()

            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            ''-----------------------------------''

            ''---- AutoFilter Button---'
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' This second AutoFilter call toggles again. Whether the arrows end up shown
                ' depends on the state the earlier call left on the active sheet.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            ''---------------------''
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            ' Any error that escapes the steps above shows its message and ends the method, so the
            ' grouping and sorting below are skipped.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ''----------------'

        Del_EmpCol()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Try
            ''----- added 28 Oct 2022''
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            ' Find looks for a cell whose whole text is "VchNumber", ignoring case. If none
            ' exists, Find returns Nothing, .Select throws, and the Catch just returns to A1.
            Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select

            Dim _ColLetter1 As String = Globals.ThisAddIn.Application.Selection.Address
            ' The selected cell's address, such as "$E$1", is passed through REMOVEALPHA, and the
            ' result is used as both ends of an "X:X" column range.
            _ColLetter1 = REMOVEALPHA(_ColLetter1)
            Globals.ThisAddIn.Application.ActiveSheet.columns(_ColLetter1 & ":" & _ColLetter1 & "").select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "General" '' Added 12 Sep 2022
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch Ex As Exception
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End Try

        ''---- Group the extracted sheet into a summary ----''
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            ' The voucher sheet, still active here, is the source of the grouping query. Its name
            ' is also given to the result sheet further down.
            Dim _SrcSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim _SelCols As String = ""
            Dim _GrpCols As String = ""
            Try
                Dim _LastCol As Object = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                For colNo As Object = 1 To _LastCol
                    Dim _ColName As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colNo).Value
                    Try
                        ' In the [Sheet$] syntax of the Jet/ACE Excel provider, a period in a
                        ' header shows up as "#", so the header is written that way here. The
                        ' result's headers are turned back after export.
                        _ColName = _ColName.Replace(".", "#")
                    Catch ex As Exception

                    End Try
                    ' Every column is selected with First() and is also listed in GROUP BY, so
                    ' rows that are equal in all columns collapse into one and nothing else is
                    ' aggregated. For a sheet "Vch_X" with headers Date and Ledger, the query
                    ' reads SELECT First([Vch_X$].[Date]) as [Date],First([Vch_X$].[Ledger]) as
                    ' [Ledger] FROM [Vch_X$] Group By [Vch_X$].[Date],[Vch_X$].[Ledger].
                    _SelCols = _SelCols & "First([" & _SrcSheet & "$].[" & _ColName & "]) as [" & _ColName & "],"
                    _GrpCols = _GrpCols & "[" & _SrcSheet & "$].[" & _ColName & "],"
                Next
                ' The trailing comma left by the loop is trimmed from both lists. With no columns,
                ' both lists stay empty.
                _SelCols = _SelCols.TrimEnd(","c)
                _GrpCols = _GrpCols.TrimEnd(","c)
            Catch ex As Exception

            End Try
            GFName = "LedVch_Extract"
            Dim _Qry As String = "SELECT " & _SelCols & " FROM [" & _SrcSheet & "$] Group By " & _GrpCols
            gREQryStr = _Qry
            Dim _ResSheet As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim _FrmNav As New FrmNavigate
            With _FrmNav
                If FrmResultsEarlyBinding() Then
                    ' If cDs holds no rows after binding, the method ends here and the source
                    ' sheet is left in place.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' The export leaves its result sheet active, so the sheet's name is read right
                    ' after it.
                    _ResSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
            Try
                ' The source sheet is deleted and the result takes over its name, so later lookups
                ' by that name find the grouped data.
                Globals.ThisAddIn.Application.Sheets(_SrcSheet).Delete()
                Globals.ThisAddIn.Application.Sheets(_ResSheet).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Name = _SrcSheet
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                Try
                    ' The row 1 headers get "." back in place of the "#" used in the query, so
                    ' "A#B" becomes "A.B".
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#", Replacement:=".", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' The exported sheet is a new sheet, so the General format on the number column
                ' has to be set again here.
                Globals.ThisAddIn.Application.Selection.Find(What:="VchNumber", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                Dim _ColLetter2 As String = Globals.ThisAddIn.Application.Selection.Address
                _ColLetter2 = REMOVEALPHA(_ColLetter2)
                Globals.ThisAddIn.Application.ActiveSheet.columns(_ColLetter2 & ":" & _ColLetter2 & "").select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End Try
            EndProgressBar()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

        ' sname is the sheet that is active after grouping. The narration step further down
        ' switches back to it by this name.
        Dim sname As String = Globals.ThisAddIn.Application.ActiveSheet.name
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sname).Sort.SortFields.Clear  ''++

            ' The four keys sort by column A first, then by D, E and B, all ascending. The first
            ' row is treated as the header.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"),
 SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"),
 SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)


            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"),
 SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sname).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"),
 SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sname).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try


        ''----------------'

        Load_CorrespondingLedgerName()

        ''----------------'


        ''-------Delete Narration 
        Try
            Dim shtname1 As String = Nothing
            ' shtname1 is whichever sheet is active after Load_CorrespondingLedgerName returns. It
            ' is sorted by A, then C, then D.
            shtname1 = Globals.ThisAddIn.Application.ActiveSheet.name
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtname1).Sort.SortFields.Clear

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtname1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"),
           SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
          Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtname1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("C2:C1048576"),
           SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
          Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtname1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"),
           SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=
          Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtname1).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

            ''------------------'
            ''---------Narration explosion


        Catch ex As Exception

        End Try


        Try
            Dim shtname As String = Nothing ''---8 Oct 2022
            ' shtname records the sheet that is active now, so the step can return to it after
            ' working on sname.
            shtname = Globals.ThisAddIn.Application.ActiveSheet.name ''---8 Oct 2022
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            ' The "Narration" column is found by a whole-cell, case-insensitive match and deleted,
            ' first on this sheet and then on sname. If either Find matches nothing, .Select on
            ' the Nothing result throws, and the rest of this block, including the return to
            ' shtname, is skipped. When shtname and sname are the same sheet, the second Find can
            ' only match a second Narration header.
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
            Dim _ColLetter3 As String = Globals.ThisAddIn.Application.Selection.Address
            _ColLetter3 = REMOVEALPHA(_ColLetter3)
            Globals.ThisAddIn.Application.ActiveSheet.columns(_ColLetter3 & ":" & _ColLetter3 & "").EntireColumn.Delete
            Globals.ThisAddIn.Application.ActiveSheet.range("A1").select
            Globals.ThisAddIn.Application.Sheets(sname).select
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Find(What:="Narration", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
            Dim _ColLetter4 As String = Globals.ThisAddIn.Application.Selection.Address
            _ColLetter4 = REMOVEALPHA(_ColLetter4)
            Globals.ThisAddIn.Application.ActiveSheet.columns(_ColLetter4 & ":" & _ColLetter4 & "").EntireColumn.Delete

            Globals.ThisAddIn.Application.ActiveSheet.range("A1").select
            Globals.ThisAddIn.Application.Sheets(shtname).select
        Catch ex As Exception

        End Try
        ''-------------'
        '' Delete Un-wanted Empty Columns -- 7th Mar 2022-----------------------'
        Del_EmpCol()
        ''----------------'

        ''---- 27 Aug 2022 -- Add Summation of value-------''
        CalculatingSumOfvalue()
        ''----------------'''

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        ' Autofit runs after CalculatingSumOfvalue, so the widths reflect the sheet as it stands
        ' at the end.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit() ''Added 24 Mar 2022
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        EndProgressBar()

    End Sub

End Class
