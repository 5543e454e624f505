' For each ticked ledger, the name is escaped for XML, a Ledger Vouchers export request is built
' into RequestXML and sent through Response_TallyRequest, and the reply is repaired, cleaned,
' parsed with XmlDocument and added to DGV_LedVch_Summary as one row per voucher date. An empty
' envelope sets Validation to "Yes" and skips the ledger, while a reply that cannot be parsed puts
' the ledger in NoRecord_All. Afterwards the grid becomes either a "No Records Found" sheet or a
' "Vch_" sheet filled through the clipboard, then formatted, sorted and trimmed of unwanted group
' columns. The steps share form fields, the clipboard and the active sheet, so their order
' matters.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports Newtonsoft.Json
Imports WFDataGridView
Imports WINCER
Imports System.Xml
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its inputs are the checked items of
    ''' Chk_ListOfLedgers, the Rb_TallyGateway and Rb_Custom buttons, gReMinVal, gReMaxVal, GFName,
    ''' LedgerName1 and the Chk_Parent and Chk_PrimaryGroup boxes. Its outputs are grid rows, new
    ''' worksheets and the fields NoRecord_All, Validation, SelectedLedgerName and SheetFileName.
    ''' </summary>
    Private Sub ListOfLedgersDetails4Ledgers()
        ' Redraw and Excel prompts are switched off before any sheet is added or deleted; with
        ' DisplayAlerts off, Excel deletes a sheet without asking the user to confirm.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try

            ' GlobalVariable1.SelectAll runs on the ledger checklist before CheckedItems is read
            ' below. Any exception is swallowed, and the loop then uses whatever items are already
            ' checked.
            Call GlobalVariable1.SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try
        ' The grid is emptied so rows from an earlier run are not mixed in; every row added later
        ' comes from this run's responses.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing   'Clear datasource

        StartProgressBar1()
        Dim ResponseXML As String = Nothing
        ' RequestXML is a shared field, filled before Response_TallyRequest is called and not
        ' passed to it. It is reset once here, not per ledger, so a ledger with neither radio
        ' button checked reuses the previous ledger's request, or Nothing for the first ledger.
        RequestXML = Nothing


        ' Each pass handles one ledger from start to finish: escape, request, repair, parse and
        ' add rows. Exceptions inside a pass are mostly caught so one ledger does not stop the
        ' others; the clipboard call further down is the exception, because it has no Try.
        For Each item In Chk_ListOfLedgers.CheckedItems
            Ledger = item.ToString
            ' Each check below runs in turn, so every listed character found is replaced.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try

            End If
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            ' Double quotes are dropped, not escaped, so a name written as Say "Hi" is sent as Say
            ' Hi.
            If Ledger.Contains(Chr(34)) Then
                Try
                    Ledger = Ledger.Replace(Chr(34), "") '"
                Catch ex As Exception

                End Try

            End If
            ' The next 26 checks cover 13 capital and 13 small circumflexed letters. Each is
            ' written as a decimal character reference whose number is the letter's code point,
            ' for example Â (U+00C2) as "&#194;". The response repair further down looks for these
            ' same references in Ledger to choose which letter to restore.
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
            ' The Else belongs only to this last check, so Ledger = Ledger runs whenever the name
            ' has no ẑ, and it changes nothing.
            If Ledger.Contains("ẑ") Then
                Try
                    Ledger = Ledger.Replace("ẑ", "&#7825;")
                Catch ex As Exception
                End Try

            Else
                Ledger = Ledger
            End If
            ' SelectedLedgerName receives the escaped form, for example "&#194;" rather than "Â".
            SelectedLedgerName = Ledger

            ' Both radio-button branches build the same envelope: a Data export of the Ledger
            ' Vouchers report for the escaped Ledger, with TDL additions that turn voucher-number
            ' explosion on and the explosion and narration flags off, plus a date range. The range
            ' runs from "01/04/" followed by gReMinVal to "31/03/" followed by gReMaxVal; since 31
            ' cannot be a month, both strings are day first.
            Try
                If Rb_TallyGateway.Checked Then
                    RequestXML = "<ENVELOPE>" &
                           "<HEADER>" &
                           "<VERSION>1</VERSION>" &
                           "<TALLYREQUEST>Export</TALLYREQUEST>" &
                           "<TYPE>Data</TYPE>" &
                           "<ID>Ledger Vouchers</ID>" &
                           "</HEADER>" &
                           "<BODY>" &
                           "<DESC>" &
                           "<STATICVARIABLES>" &
                           "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                           "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
                           "</STATICVARIABLES>" &
                           "<TDL>" &
                           "<TDLMESSAGE>" &
                           "<REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                           "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                           "<ADD> SET: ExplodeFlag :""No""</ADD>" &
                           "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" &
                           "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" &
                           "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                           "</REPORT>" &
                           "</TDLMESSAGE>" &
                           "</TDL>" &
                           "</DESC>" &
                           "</BODY>" &
                           "</ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    RequestXML = "<ENVELOPE>" &
                           "<HEADER>" &
                           "<VERSION>1</VERSION>" &
                           "<TALLYREQUEST>Export</TALLYREQUEST>" &
                           "<TYPE>Data</TYPE>" &
                           "<ID>Ledger Vouchers</ID>" &
                           "</HEADER>" &
                           "<BODY>" &
                           "<DESC>" &
                           "<STATICVARIABLES>" &
                           "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                           "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
                           "</STATICVARIABLES>" &
                           "<TDL>" &
                           "<TDLMESSAGE>" &
                           "<REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                           "<ADD> SET:ExplodeVNum :""Yes""</ADD>" &
                           "<ADD> SET: ExplodeFlag :""No""</ADD>" &
                           "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" &
                           "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" &
                           "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" &
                           "</REPORT>" &
                           "</TDLMESSAGE>" &
                           "</TDL>" &
                           "</DESC>" &
                           "</BODY>" &
                           "</ENVELOPE>"
                End If

                ResponseXML = Nothing
                ' The returned string is not checked for Nothing or emptiness here. A Nothing
                ' result makes the first unguarded Replace or Contains below throw into the catch
                ' that shows the no-response message, while an empty string passes on to the
                ' envelope test.
                ResponseXML = Response_TallyRequest()


                ' Only the first reference found, in the order of this ElseIf chain, picks the
                ' letter, and every "?" and every U+FFFD replacement character in the whole
                ' response is turned into that letter. Example: a ledger with both Ĉ and â
                ' contains "&#264;" and "&#226;"; "&#264;" is tested first, so all "?" become Ĉ. A
                ' ledger with no such reference takes the final Else, where "?" is deleted and
                ' U+FFFD is left alone.
                If Ledger.Contains("&#194;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Û")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "â")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ê")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "î")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ô")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "û")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try

                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        ResponseXML = ResponseXML.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        ResponseXML = ResponseXML.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try

                Else
                    ResponseXML = ResponseXML.Replace("?", "")
                End If
                ' An envelope with nothing inside means no vouchers. Validation becomes "Yes", and
                ' Continue For skips the temporary sheet, the parsing and the rows for this
                ' ledger, so the ledger is not added to NoRecord_All either.
                If ResponseXML.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"

                    Try
                        ' HttpReplace runs here and again just after this Try block, so a
                        ' non-empty response passes through it twice, while a request that throws
                        ' passes through it once.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' The iteration does not stop after the message; control falls through to the
                ' clean-up and parsing steps with whatever ResponseXML holds.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The text box value is read and then immediately replaced by ResponseXML, so only the
            ' response reaches the clipboard and the clean-up below.
            Dim xmldata As String = Nothing
            xmldata = RTxt_XML.Text
            xmldata = ResponseXML

            ' Clipboard.SetText rejects a Nothing or empty string, and no Try in this method
            ' surrounds the call, so such a response ends the whole procedure here rather than
            ' only this ledger.
            Clipboard.SetText(xmldata)

            ' Worksheets.Add with an After argument places a new sheet right after the active one
            ' and makes it active. Nothing is written to it, and it is the sheet deleted a few
            ' steps below.
            Dim currentSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Line breaks become spaces, so the fixed-spacing pattern below can match
                    ' across what were separate lines.
                    xmldata = xmldata.Replace(vbCr, " ") '\r
                Catch ex As Exception
                End Try
                Try
                    xmldata = xmldata.Replace(vbLf, " ") '\n
                Catch ex As Exception
                End Try
                ' Empty date elements are removed because the row loop runs once per DSPVCHDATE
                ' node; left in, they would add rows.
                If xmldata.Contains("<DSPVCHDATE></DSPVCHDATE>") Then xmldata = xmldata.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                ' Every credit amount gets an empty narration element after it, and the next step
                ' takes it back out wherever a real narration element follows. Example:
                ' "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>" first gains an empty pair between
                ' the tags and is then restored, while an entry with no narration keeps the empty
                ' pair.
                If xmldata.Contains("</DSPVCHCRAMT>") Then xmldata = xmldata.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")

                ' The match needs exactly six characters of white space between the two tags, such
                ' as a CR LF pair turned into two spaces plus four spaces of indentation. Any
                ' other spacing leaves the inserted empty element in place next to the real one.
                If xmldata.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then xmldata = xmldata.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")

            Catch ex As Exception
            End Try
            ResponseXML = xmldata


            Try
                ' Every double quote in the response is removed, including any that delimit
                ' attribute values, and Trim drops the leading and trailing spaces left by the
                ' line-break clean-up.
                ResponseXML = ResponseXML.Replace(Chr(34), "").Trim
            Catch
            End Try

            Try
                Clipboard.Clear()
            Catch

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' This deletes the sheet added before the clean-up, which is still the active
                ' sheet; with DisplayAlerts off, Excel does not ask for confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch
            End Try

            EndProgressBar()

            ' The status text uses the escaped Ledger, so a name with & shows as &amp; here.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a String with = Nothing is True both for Nothing and for
            ' an empty string, so either one skips the regex clean-up.
            If ResponseXML = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim xmlInputString As String = ResponseXML
                    ' Encoded CR, LF and CRLF sequences and &quot; entities are removed entirely,
                    ' not turned into spaces.
                    Dim strRegexPattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim rgx = New Regex(strRegexPattern, RegexOptions.Compiled)
                    Dim strReplace As String = ""
                    Dim RegExpInput As String = rgx.Replace(xmlInputString, strReplace)
                    ResponseXML = RegExpInput
                Catch ex As Exception
                End Try
            End If
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so
                ' XmlDocument.Load would reject the text if it stayed.
                ResponseXML = ResponseXML.Replace(Chr(5), " ")  'Replace Acknowledge character
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New XmlDocument
                Try
                    ' Parsing from the string is tried first. On any failure, GetNewXMLFile is
                    ' given the same text and the document is loaded instead from test_Db.XML
                    ' under pfFolderPath. If that load also fails, the outer catch adds the ledger
                    ' to NoRecord_All.
                    xmlDoc.Load(New StringReader(ResponseXML))
                Catch ex As Exception
                    GetNewXMLFile(ResponseXML)
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    ' This runs after Load, so xmlDoc is unchanged; only the ResponseXML string is
                    ' edited, and it is not parsed again below.
                    ResponseXML = ResponseXML.Replace("&amp:", "&")
                Catch ex As Exception
                End Try


                Dim xmlnode As XmlNodeList
                ' The absolute path "/ENVELOPE" matches the document's root element only when it
                ' is named ENVELOPE, so the loop below runs at most once. The element names used
                ' after it are read as direct children of that root.
                xmlnode = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                '**************
                Dim DSPVCHDATE = Nothing 'DSPVCHDATE
                ' Six parallel ArrayLists hold one entry per child element in document order. The
                ' rows built later pair them by index, so row i takes the i-th date, account,
                ' type, number, debit and credit.
                Dim DSPVCHDATE_All As New ArrayList()
                Dim DSPVCHLEDACCOUNT = Nothing 'DSPVCHLEDACCOUNT
                Dim DSPVCHLEDACCOUNT_All As New ArrayList
                Dim DSPVCHTYPE = Nothing 'DSPVCHTYPE
                Dim DSPVCHTYPE_All As New ArrayList
                Dim DSPEXPLVCHNUMBER As String = Nothing 'DSPEXPLVCHNUMBER
                Dim DSPEXPLVCHNUMBER_All As New ArrayList
                Dim DSPVCHDRAMT As String = Nothing 'DSPVCHDRAMT
                Dim DSPVCHDRAMT_All As New ArrayList
                Dim DSPVCHCRAMT As String = Nothing 'DSPVCHCRAMT
                Dim DSPVCHCRAMT_All As New ArrayList

                '********************
                For Each xmlnod As XmlNode In xmlnode
                    ' i is reused as the row loop index below, and the For overwrites this 0.
                    Dim i As Integer = 0

                    '*******************************************
                    Dim xSPVCHDATE = xmlnod.SelectNodes("DSPVCHDATE") 'DSPVCHDATE
                    For Each xnode As XmlNode In xSPVCHDATE
                        Try
                            DSPVCHDATE = xnode.InnerText
                            ' Each date is wrapped as the text CDate('...'); for example, inner
                            ' text X becomes CDate('X'). The wrapper travels through the grid and
                            ' the paste and is stripped from column A on the sheet later.
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                            DSPVCHDATE_All.Add(DSPVCHDATE)
                        Catch ex1 As Exception
                        End Try
                    Next

                    '*******************************************
                    Dim xSPVCHLEDACCOUNT = xmlnod.SelectNodes("DSPVCHLEDACCOUNT") 'DSPVCHLEDACCOUNT
                    For Each xnode As XmlNode In xSPVCHLEDACCOUNT
                        Try
                            DSPVCHLEDACCOUNT = xnode.InnerText
                            DSPVCHLEDACCOUNT_All.Add(DSPVCHLEDACCOUNT)
                        Catch ex1 As Exception
                        End Try
                    Next
                    '*******************************************
                    Dim xSPVCHTYPE = xmlnod.SelectNodes("DSPVCHTYPE") 'DSPVCHTYPE
                    For Each xnode As XmlNode In xSPVCHTYPE
                        Try
                            ' An empty voucher type is stored as "-" so column D is not blank for
                            ' that row, which lets the later blank-row delete on column D keep it.
                            If xnode.InnerText <> "" Then
                                DSPVCHTYPE = xnode.InnerText
                            Else
                                DSPVCHTYPE = "-"
                            End If
                            DSPVCHTYPE_All.Add(DSPVCHTYPE)
                        Catch ex1 As Exception
                        End Try
                    Next
                    '**************************************

                    '*******************************************
                    Dim xDSPEXPLVCHNUMBER = xmlnod.SelectNodes("DSPEXPLVCHNUMBER") 'DSPEXPLVCHNUMBER
                    For Each xnode As XmlNode In xDSPEXPLVCHNUMBER
                        Try
                            If xnode.InnerText <> "" Then
                                DSPEXPLVCHNUMBER = xnode.InnerText
                                ' The first six characters are dropped, then the text is trimmed
                                ' and its last character dropped. Example: "ABCDEF12X" becomes
                                ' "12X" and then "12". Text shorter than six characters makes
                                ' Remove throw, and the catch adds nothing for that node, so later
                                ' entries in this list each sit one index earlier.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim.Remove(DSPEXPLVCHNUMBER.Trim.Length - 1)
                            Else
                                DSPEXPLVCHNUMBER = "-"
                            End If
                            DSPEXPLVCHNUMBER_All.Add(DSPEXPLVCHNUMBER)
                        Catch ex1 As Exception
                        End Try
                    Next
                    '*******************************************
                    Dim xSPVCHDRAMT = xmlnod.SelectNodes("DSPVCHDRAMT") 'DSPVCHDRAMT
                    For Each xnode As XmlNode In xSPVCHDRAMT
                        Try
                            DSPVCHDRAMT = xnode.InnerText
                            ' Every hyphen is removed, not only a leading minus sign, so
                            ' "-1500.00" becomes "1500.00"; credit amounts below are kept as
                            ' returned.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMT_All.Add(DSPVCHDRAMT)
                        Catch ex1 As Exception
                        End Try
                    Next
                    '*******************************************
                    Dim xSPVCHCRAMT = xmlnod.SelectNodes("DSPVCHCRAMT") 'DSPVCHCRAMT
                    For Each xnode As XmlNode In xSPVCHCRAMT
                        Try
                            DSPVCHCRAMT = xnode.InnerText
                            DSPVCHCRAMT_All.Add(DSPVCHCRAMT)
                        Catch ex1 As Exception
                        End Try
                    Next

                    ' Rows are counted from the date nodes alone. When another list is shorter,
                    ' Item(i) throws, the Try for that cell swallows it, and the cell stays empty.
                    For i = 0 To xSPVCHDATE.Count - 1
                        DGV_LedVch_Summary.Rows.Add()

                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = DSPVCHDATE_All.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Only "&lt;", "&gt;" and "&amp;" are turned back. Accented letters
                            ' stay as references, for example "&#194;", in column B.
                            Ledger = Ledger.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNT_All.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = DSPVCHTYPE_All.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBER_All.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = DSPVCHDRAMT_All.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = DSPVCHCRAMT_All.Item(i)
                        Catch ex As Exception
                        End Try

                    Next

                Next

            Catch ex As Exception
                ' Any exception from loading or walking the document lands here. The ledger is
                ' recorded in NoRecord_All, the progress bar ends, and the loop moves on to the
                ' next checked ledger.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try
        Next
        ' With no grid rows at all, a new sheet named from ListOfSheetNames(GFName) shows only a
        ' bold "No Records Found" in A1.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()

            Dim currentSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ActFileName As String = GFName
            Try
                ' Excel rejects a sheet name that is already in use or longer than 31 characters;
                ' the empty catch then keeps the default name Excel gave the new sheet.
                SheetFileName = ListOfSheetNames(ActFileName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            ' Validation is reset to "No" before the sheet is built, and the exit check after
            ' FreezeHeaderRow reads it again.
            Validation = "No"
            Dim currentSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ActFileName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(ActFileName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try

            Try
                ' Delimiters runs after the sheet is renamed and before the grid is pasted; any
                ' exception from it is ignored.
                Delimiters()
            Catch ex As Exception
            End Try

            Dim i As Integer = 0
            ' Row 1 gets the grid's column header text, one column per grid column starting at A,
            ' because the clipboard copy below leaves headers out.
            For i = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary.Columns(i).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied as Unicode text without headers, with tab-separated cells and
                ' one line per row, and pasted into a range starting at A2. Example: 7 columns and
                ' 10 rows select from A2 to row 11 of the column ConvertToLetter(7) returns, since
                ' row 1 holds the headers.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary.SelectAll()
                Dim data = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(data, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & CStr(DGV_LedVch_Summary.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' releaseObject1 is given the worksheet reference once the paste is done; later steps
            ' reach the sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33 '' STANDARD
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With

            With Globals.ThisAddIn.Application.ActiveSheet
                .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With

            ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the header
            ' row stays visible when the user scrolls.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            With Globals.ThisAddIn.Application.ActiveSheet
                ' Row 1 is centered here but set to left alignment later in the formatting block,
                ' so the later setting is the one that remains.
                With .Cells(1, 1)
                    .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True
                End With
            End With

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim lLastRow As Object

            ' lLastRow counts columns from 0 across the used range. Any column wider than 80 after
            ' AutoFit is capped at 80 and its cells wrap; for example, a column at 120 becomes 80
            ' with wrapped text, while one at 60 is left alone.
            For lLastRow = 0 To Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, lLastRow + 1).entirecolumn.select()

                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, lLastRow + 1).entirecolumn.WrapText = True

                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, lLastRow + 1).select()
            Next

            FreezeHeaderRow()
            ' RowCount is above zero in this branch, and Validation was set to "No" when the
            ' branch began. Nothing in this method changes either value after that, so whether
            ' this exit is taken depends on the calls made in between.
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub

            Else
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                ' Removing "CDate('" and "')" from column A leaves the plain date text that was
                ' wrapped during parsing. xlPart lets each replace work inside a cell rather than
                ' only on whole values.
                Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, _
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                    , ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, _
                   SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                   , ReplaceFormat:=False)
                Try
                    ' HormoniseColName runs after the date clean-up and before the alignment
                    ' steps, and any failure in it is ignored.
                    HormoniseColName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try

                    ' Alignment is set per column: A right, B to D left, E to G right. As pasted,
                    ' grid cells 0 to 6 land in A to G, so the date, ledger, account and type come
                    ' first, then the number, debit and credit.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Catch ex As Exception

                End Try
                Try
                    ' As pasted, F and G receive grid cells 5 and 6, the debit and credit lists,
                    ' and they get Excel's built-in Comma style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try

                Try
                    ' Rows whose column D cell is blank are deleted. Column D holds voucher types,
                    ' which are "-" when empty, so a blank there comes from a row whose type entry
                    ' was missing. SpecialCells throws when there are no blanks, and the catch
                    ' then leaves the sheet as it is.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The sort fields are set on the worksheet named by LedgerName1, while the key
                    ' ranges come from Application.Range and so refer to the active sheet. Keys
                    ' are date, then type, then number, all ascending, and the first row is
                    ' treated as a header. If LedgerName1 names no sheet, Worksheets throws and no
                    ' sort happens.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields
                        .Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:= _
                        XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        .Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:= _
                       XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                        .Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:= _
                    XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                    End With
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                        .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With

                Catch ex As Exception
                End Try

                Try

                    ' ActShtName is set to the active sheet's name right before
                    ' AddingParentAndPrimaryGroup runs, which happens when either box is ticked.
                    If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        AddingParentAndPrimaryGroup()
                    End If
                Catch ex As Exception
                End Try

                ' When the primary-group box is unticked, the columns headed CorrLN_PrimaryGroup
                ' and LN_PrimaryGroup are removed. Each header is searched for in row 1 with a
                ' whole-cell match; if it is missing, Find returns Nothing, Select throws, and the
                ' catch skips the delete.
                If Chk_PrimaryGroup.Checked = False Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()


                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:= _
                            XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                            XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                        Dim ColAddress As String = Globals.ThisAddIn.Application.Selection.Address

                        ' The cell address goes through REMOVEALPHA, and the result is used as
                        ' both ends of the Columns range passed to Delete.
                        ColAddress = REMOVEALPHA(ColAddress)

                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColAddress & ":" & ColAddress & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try


                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()


                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:= _
                            XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                            XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                        Dim ColAddress As String = Globals.ThisAddIn.Application.Selection.Address

                        ColAddress = REMOVEALPHA(ColAddress)

                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColAddress & ":" & ColAddress & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                End If

                ' The parent columns get the same removal, CorrLN_Parent and then LN_Parent, when
                ' the parent box is unticked.
                If Chk_Parent.Checked = False Then
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()


                        Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:= _
                            XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                            XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                        Dim ColAddress As String = Globals.ThisAddIn.Application.Selection.Address

                        ColAddress = REMOVEALPHA(ColAddress)

                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColAddress & ":" & ColAddress & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()


                        Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:= _
                            XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                            XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                        Dim ColAddress As String = Globals.ThisAddIn.Application.Selection.Address
                        ColAddress = REMOVEALPHA(ColAddress)

                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColAddress & ":" & ColAddress & "").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try
                End If

                Try

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Range.AutoFilter with no arguments toggles the filter drop-downs on the
                    ' region containing A1.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    ' The file that the parse fallback loads from is deleted here. This step is
                    ' reached only in this branch; the other paths leave the file in place.
                    If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub

End Class
