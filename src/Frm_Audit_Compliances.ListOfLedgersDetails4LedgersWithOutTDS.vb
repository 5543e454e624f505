' Fetches the voucher list of each ledger in Ary_LedgersUnderExpenseVouchers from Tally through an
' XML export request, and gathers into the DGV_LedVch_Summary grid every voucher line whose
' counter ledger name does not contain "tds". For each ledger the path is: escape the name for
' XML, build RequestXML, call Response_TallyRequest, patch the reply text, load it into an
' XmlDocument, and read six parallel element lists that are paired by index into grid rows. Rows
' from all ledgers build up in the grid, and a ledger whose reply cannot be parsed is added to
' NoRecord_All. After the loop, an empty grid gives a sheet that says "No Records Found".
' Otherwise the rows are pasted into a new sheet through the clipboard, then formatted and sorted,
' and parent and primary group columns are added or removed by the check boxes.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no parameters and returns nothing. It reads the ledger list, the year bounds gReMinVal
    ''' and gReMaxVal, and the form's radio buttons and check boxes. Its results are the new
    ''' worksheet, the grid contents and the entries added to NoRecord_All.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersWithOutTDS()
        ' Screen updating and alert prompts are switched off for the whole run. Suppressing alerts
        ' is what lets the sheet deletions further down go through without a prompt. Within this
        ' method, screen updating is turned back on only in the path that reports no response.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The grid is cleared once, before the loop, so it collects the rows of every ledger and
        ' is written out in one piece at the end. Leaving it unbound lets Rows.Add be used below.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing
        StartProgressBar1()
        Dim requestout_res As String = Nothing
        ' RequestXML is reset here and rebuilt for each ledger before Response_TallyRequest is
        ' called. If neither radio button is checked, it keeps its earlier value, which is Nothing
        ' on the first ledger.
        RequestXML = Nothing

        ' Each pass handles one ledger from start to end: escape, request, clean the reply, parse,
        ' add grid rows. A failure while requesting ends the whole method, while a failure while
        ' parsing only moves on to the next ledger.
        For Each LdgrName As Object In Ary_LedgersUnderExpenseVouchers
            ' LdgrNm keeps the name exactly as listed, and this is what the grid shows. Ledger
            ' becomes the escaped copy that is used in the request, in messages and in
            ' NoRecord_All.
            Dim LdgrNm As String = LdgrName.ToString
            Ledger = LdgrNm
            ' Each check below runs in turn, so every listed character found is replaced.
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand must be escaped before any other replacement, because every
                    ' later substitution inserts text that starts with an ampersand. If it were
                    ' done afterwards, the "<" in "A<B" would end up as "&amp;lt;" instead of
                    ' "&lt;".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            ' Angle brackets need no Contains test, because Replace returns the text unchanged
            ' when nothing matches. For example, "A<B>" becomes "A&lt;B&gt;".
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are escaped, so the name sent to Tally is the stored name.
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception

                End Try
            End If
            ' From here on, each listed accented letter becomes a decimal numeric character
            ' reference, so "Âcme" is sent as "&#194;cme" and the letter travels as plain ASCII.
            ' The same references are tested again once the reply arrives, to decide which letter
            ' to put back.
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
            ' Lower-case letters get references of their own, separate from the upper-case ones,
            ' so the letter restored in the reply keeps the case it has in the name.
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


            ' SelectedLedgerName receives the escaped form, for example "A&amp;B", not the name as
            ' listed.
            SelectedLedgerName = Ledger
            ' Any exception from here to the matching handler ends the whole method with a message
            ' instead of moving to the next ledger. This includes a reply of Nothing.
            Try

                ' Both branches build the same envelope, so the radio button only decides whether
                ' RequestXML is rebuilt. The envelope asks for this one ledger's vouchers in XML,
                ' with voucher numbers shown and narrations not. The period runs from 1 April of
                ' the year in gReMinVal to 31 March of the year in gReMaxVal, written
                ' day/month/year.
                If Rb_TallyGateway.Checked Then
                    RequestXML = "<ENVELOPE>" +
                   "<HEADER>" +
                   "<VERSION>1</VERSION>" +
                   "<TALLYREQUEST>Export</TALLYREQUEST>" +
                   "<TYPE>Data</TYPE>" +
                   "<ID>Ledger Vouchers</ID>" +
                   "</HEADER>" +
                   "<BODY>" +
                   "<DESC>" +
                   "<STATICVARIABLES>" +
                   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                   "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" +
                   "</STATICVARIABLES>" +
                   "<TDL>" +
                   "<TDLMESSAGE>" +
                   "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" +
                    "<ADD> SET:ExplodeVNum :""Yes""</ADD>" +
                   "<ADD> SET: ExplodeFlag :""No""</ADD>" +
                   "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" +
                   "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" +
                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" +
                   "</REPORT>" +
                   "</TDLMESSAGE>" +
                   "</TDL>" +
                   "</DESC>" +
                   "</BODY>" +
                   "</ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    RequestXML = "<ENVELOPE>" +
                   "<HEADER>" +
                   "<VERSION>1</VERSION>" +
                   "<TALLYREQUEST>Export</TALLYREQUEST>" +
                   "<TYPE>Data</TYPE>" +
                   "<ID>Ledger Vouchers</ID>" +
                   "</HEADER>" +
                   "<BODY>" +
                   "<DESC>" +
                   "<STATICVARIABLES>" +
                   "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" +
                   "<LEDGERNAME>" & Ledger & "</LEDGERNAME>" +
                   "</STATICVARIABLES>" +
                   "<TDL>" +
                   "<TDLMESSAGE>" +
                   "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" +
                   "<ADD> SET:ExplodeVNum :""Yes""</ADD>" +
                   "<ADD> SET: ExplodeFlag :""No""</ADD>" +
                   "<ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD>" +
                   "<ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD>" +
                    "<ADD> SET:ExplodeNarrFlag :""No""</ADD>" +
                   "</REPORT>" +
                   "</TDLMESSAGE>" +
                   "</TDL>" +
                   "</DESC>" +
                   "</BODY>" +
                   "</ENVELOPE>"
                End If
                requestout_res = Nothing
                ' The whole reply arrives as one string. If it is Nothing, a Replace or Contains
                ' call below throws, and the handler reports that no response was received.
                requestout_res = Response_TallyRequest()
                ' Only the first reference in this chain that the escaped name contains decides
                ' the repair: every "?" and every U+FFFD replacement character anywhere in the
                ' reply becomes that one letter. For example, for "Ĉar" the request carried
                ' "&#264;ar", and a reply containing "?ar" becomes "Ĉar". If a name holds two
                ' different accented letters, only the one that comes first in this order is put
                ' back.
                If Ledger.Contains("&#194;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Â")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ê")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Î")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ô")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Û")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "Ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "Ẑ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    ' The lower-case branches work the same way, so for a name with "â" each "?"
                    ' in the reply becomes "â", not "Â".
                    Try
                        requestout_res = requestout_res.Replace("?", "â")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "â")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ĉ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ĉ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ê")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ê")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ĝ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ĝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ĥ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ĥ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "î")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "î")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ĵ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ĵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ô")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ô")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ŝ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ŝ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "û")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "û")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ŵ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ŵ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ŷ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ŷ")
                    Catch ex As Exception

                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        requestout_res = requestout_res.Replace("?", "ẑ")
                    Catch ex As Exception

                    End Try
                    Try
                        requestout_res = requestout_res.Replace("�", "ẑ")
                    Catch ex As Exception

                    End Try
                Else
                    ' When the name has no accented reference, every "?" is simply deleted, so
                    ' "Cash?Book" becomes "CashBook". Unlike the branches above, this Replace has
                    ' no handler of its own, so a reply of Nothing throws here.
                    requestout_res = requestout_res.Replace("?", "")
                End If
                ' An envelope with nothing inside means the ledger has no vouchers in the period.
                ' Validation is set to "Yes" and the loop moves on without adding rows or creating
                ' a sheet.
                If requestout_res.Contains("<ENVELOPE></ENVELOPE>") Then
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
                ' Before the message, the progress bar is closed and screen updating is restored.
                ' The method then exits, so ledgers not yet requested are skipped and rows already
                ' in the grid are not written to any sheet.
                EndProgressBar()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim xmlStrng As String = Nothing
            xmlStrng = RTxt_XML.Text
            xmlStrng = requestout_res
            ' The reply is put on the clipboard, and a new sheet is added after the active one.
            ' Worksheets.Add makes the new sheet active, so it is the sheet deleted a few steps
            ' below, after the clipboard is cleared.
            Clipboard.SetText(xmlStrng)
            Dim newBook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Carriage returns and line feeds become spaces, so the reply is one line and
                    ' the fixed patterns below, which rely on spaces between tags, can match.
                    xmlStrng = xmlStrng.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    xmlStrng = xmlStrng.Replace(vbLf, " ")
                Catch ex As Exception

                End Try
                ' An empty date element is removed completely, so it adds nothing to the date
                ' list. Rows are built by counting dates, so leaving it in would create a row of
                ' its own.
                If xmlStrng.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    xmlStrng = xmlStrng.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If xmlStrng.Contains("</DSPVCHCRAMT>") Then
                    ' Every credit amount is followed by an empty narration element, and the next
                    ' step takes this back where a narration already followed after exactly six
                    ' spaces. For example, "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>x" first
                    ' gains an empty pair before the spaces, and then returns to its original
                    ' form, so only one narration element follows that amount.
                    xmlStrng = xmlStrng.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If xmlStrng.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    xmlStrng = xmlStrng.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            Dim var As String = xmlStrng
            Try
                ' Every double quote is removed from the whole text, markup included, and outer
                ' spaces are trimmed. The result, var, is the text that gets parsed.
                var = var.Replace("""", "").Trim
            Catch ex As Exception

            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                ' Alerts are suppressed again just before the delete, so Excel does not ask for
                ' confirmation. The sheet removed is the active one, which is the sheet added
                ' above.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Catch ex As Exception

            End Try

            EndProgressBar()

            ' The status message shows the escaped name, so a ledger listed as "A&B" appears as
            ' "Extracting A&amp;B Transactions...Please wait...".
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic a string compared with Nothing is also equal when it is empty, so an
            ' empty reply skips the cleanup below.
            If var = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim STr3 As String = var
                    ' Encoded carriage returns and line feeds, and the &quot; reference, are
                    ' deleted outright, so "A&#13;&#10;B" is read as "AB" in the parsed values.
                    Dim rx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", (RegexOptions.Compiled))
                    Dim STr4 As String = rx.Replace(STr3, "")
                    var = STr4
                Catch ex As Exception

                End Try
            End If
            Try
                ' Control character 5 becomes a space because XML 1.0 does not allow it, and the
                ' parser would reject the whole reply if it stayed.
                var = var.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As XmlDocument = New XmlDocument
                ' With no resolver set, loading does not fetch external DTDs or entities that the
                ' reply refers to.
                doc.XmlResolver = Nothing
                Try
                    ' If the string does not parse, GetNewXMLFile is given the text, and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. If that load
                    ' throws too, the handler at the end of this block adds the ledger to
                    ' NoRecord_All.
                    doc.Load(New StringReader(var))
                Catch ex As Exception
                    GetNewXMLFile(var)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    var = var.Replace("&amp:", "&")
                Catch ex As Exception

                End Try


                ' The root is selected by an absolute path, so the loop below runs once when the
                ' root element is ENVELOPE and not at all otherwise. All six lists are read from
                ' direct children of that root.
                Dim Docnodes1 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim Envloptpath11 As XmlNode
                Dim VoucherDate As String = Nothing
                ' The lists are created anew for each ledger and are paired purely by index. Entry
                ' i of each list goes into the same grid row, so the order of the elements in the
                ' reply decides which values end up together.
                Dim ArrVoucherDate As New ArrayList
                Dim Ledgername As String = Nothing
                Dim ArrLedgername As New ArrayList
                Dim LedgerType As String = Nothing
                Dim ArrLedgerType As New ArrayList
                Dim ExplVchnumber As String = Nothing
                Dim ArrExplVchnumber As New ArrayList
                Dim VchAmt As String = Nothing
                Dim ArrVchAmt As New ArrayList
                Dim VchCrAmt As String = Nothing
                Dim ArrVchCrAmt As New ArrayList
                For Each Envloptpath11 In Docnodes1
                    Dim nodes01 As XmlNodeList
                    Dim nodes02 As XmlNodeList
                    Dim nodes03 As XmlNodeList
                    Dim nodes04 As XmlNodeList
                    Dim nodes05 As XmlNodeList
                    Dim nodes06 As XmlNodeList
                    Dim intCount1 As Integer = 0
                    nodes01 = Envloptpath11.SelectNodes("DSPVCHDATE")
                    For Each node As XmlNode In nodes01
                        Try
                            VoucherDate = node.InnerText
                            ' The date is stored as the text "CDate('" plus the date plus "')".
                            ' The Excel Replace calls near the end remove this wrapper from column
                            ' A, leaving the date text itself.
                            VoucherDate = "CDate('" & VoucherDate & "')"
                            ArrVoucherDate.Add(VoucherDate)
                        Catch ex As Exception

                        End Try
                    Next

                    nodes02 = Envloptpath11.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each node2 As XmlNode In nodes02
                        Try
                            Ledgername = node2.InnerText
                            ArrLedgername.Add(Ledgername)
                        Catch ex As Exception
                        End Try
                    Next
                    nodes03 = Envloptpath11.SelectNodes("DSPVCHTYPE")
                    For Each node3 As XmlNode In nodes03
                        Try
                            ' An empty voucher type is stored as "-". This keeps column D
                            ' non-blank, which matters because rows with a blank D are deleted
                            ' from the sheet later.
                            If node3.InnerText <> "" Then
                                LedgerType = node3.InnerText
                            Else
                                LedgerType = "-"
                            End If
                            ArrLedgerType.Add(LedgerType)
                        Catch ex As Exception
                        End Try
                    Next
                    nodes04 = Envloptpath11.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each node41 As XmlNode In nodes04
                        Try
                            If node41.InnerText <> "" Then
                                ExplVchnumber = node41.InnerText
                                ' Worked example: "ABCDEF17)" loses its first six characters to
                                ' give "17)", and then its last character to give "17". Text too
                                ' short for this throws, and the catch adds "-", so this list keeps
                                ' step with the others.
                                ExplVchnumber = ExplVchnumber.Remove(0, 6)
                                ExplVchnumber = ExplVchnumber.Trim.Remove(ExplVchnumber.Trim.Length - 1)
                            Else
                                ExplVchnumber = "-"
                            End If
                            ArrExplVchnumber.Add(ExplVchnumber)
                        Catch ex As Exception
                            ArrExplVchnumber.Add("-")
                        End Try
                    Next
                    nodes05 = Envloptpath11.SelectNodes("DSPVCHDRAMT")
                    For Each node5 As XmlNode In nodes05
                        Try
                            VchAmt = node5.InnerText
                            ' All minus signs are removed from debit amounts, so "-1500.00"
                            ' becomes "1500.00". Credit amounts below are kept exactly as
                            ' received.
                            VchAmt = VchAmt.Replace("-", "")
                            ArrVchAmt.Add(VchAmt)
                        Catch ex As Exception
                        End Try
                    Next

                    nodes06 = Envloptpath11.SelectNodes("DSPVCHCRAMT")
                    For Each node6 As XmlNode In nodes06
                        Try
                            VchCrAmt = node6.InnerText
                            ArrVchCrAmt.Add(VchCrAmt)
                        Catch ex As Exception
                        End Try
                    Next
                    ' One grid row is made per date entry, and the other lists are read at the
                    ' same i. If the ledger-name list is shorter than the date list, reading it
                    ' throws outside any inner handler, which sends the ledger to NoRecord_All
                    ' while rows already added stay. If another list is shorter, only its cell is
                    ' left empty, because each cell has its own handler.
                    For i = 0 To nodes01.Count - 1
                        Dim lowercaseWord = LCase(ArrLedgername(i).ToString())
                        ' Lines whose counter ledger name contains "tds" in any case are left out,
                        ' so "TDS Payable" is skipped and "Rent" is kept. The test matches
                        ' anywhere in the name, not just whole words.
                        If lowercaseWord.Contains("tds") Then
                            Continue For
                        Else
                            ' The new row is always the last one, so RowCount - 1 addresses it.
                            ' Cells 0 to 6 receive the date, the listed ledger name, the counter
                            ' ledger, the voucher type, the voucher number, the debit and the
                            ' credit, and pasting puts them into columns A to G.
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                DGV_LedVch_Summary.Rows((DGV_LedVch_Summary.RowCount - 1)).Cells(0).Value = ArrVoucherDate(i)
                            Catch ex As Exception

                            End Try
                            Try
                                ' The ledger column takes the name as listed, before escaping.
                                Ledger = Ledger.Replace("&amp;", "&")
                                DGV_LedVch_Summary.Rows((DGV_LedVch_Summary.RowCount - 1)).Cells(1).Value = LdgrNm
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows((DGV_LedVch_Summary.RowCount - 1)).Cells(2).Value = ArrLedgername(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows((DGV_LedVch_Summary.RowCount - 1)).Cells(3).Value = ArrLedgerType(i)
                            Catch ex As Exception

                            End Try
                            Try

                                DGV_LedVch_Summary.Rows((DGV_LedVch_Summary.RowCount - 1)).Cells(4).Value = ArrExplVchnumber(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows((DGV_LedVch_Summary.RowCount - 1)).Cells(5).Value = ArrVchAmt(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows((DGV_LedVch_Summary.RowCount - 1)).Cells(6).Value = ArrVchCrAmt(i)
                            Catch ex As Exception

                            End Try
                        End If
                    Next

                Next

            Catch ex As Exception

                ' Any failure while parsing or filling rows ends up here. The escaped name is
                ' recorded in NoRecord_All, and the loop continues with the next ledger.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
                Continue For
            End Try


        Next
        ' An empty grid after the loop gives a sheet that says only "No Records Found". This
        ' happens when every ledger had no vouchers, failed to parse, or had only lines that the
        ' "tds" test left out.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()

            Dim newBook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim groupFileName As String = GFName
            ' The sheet is named "Vch_" plus what ListOfSheetNames returns for GFName. If Excel
            ' rejects the name, for example because it is longer than 31 characters or already in
            ' use, the error is ignored and the sheet keeps its default name.
            Try
                SheetFileName = ListOfSheetNames(groupFileName)

                Globals.ThisAddIn.Application.ActiveSheet.name = ("Vch_" + SheetFileName)
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            Validation = "No"
            Dim newBook As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim groupFileName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(groupFileName)

                Globals.ThisAddIn.Application.ActiveSheet.name = ("Vch_" + SheetFileName)
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try


            Dim icolCount As Integer = 0
            ' Row 1 receives the grid's column header texts, one per column, starting at column A.
            For icolCount = 0 To DGV_LedVch_Summary.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, icolCount + 1) = DGV_LedVch_Summary.Columns(icolCount).HeaderText.ToString()
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                '----Append Datasheet Into EXCEL----
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' The data rows pass through the clipboard as tab-separated Unicode text without
                ' headers, and are pasted below the header row. The target range ends at RowCount
                ' + 1 because row 1 holds the headers, so 50 grid rows fill rows 2 to 51.
                DGV_LedVch_Summary.SelectAll()
                Dim DGCptext = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(System.Windows.Forms.DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(DGCptext, System.Windows.Forms.TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) & (DGV_LedVch_Summary.RowCount + 1), misValue).Select()
                .Paste()
                ' The clipboard is cleared right after pasting, so the grid text does not remain
                ' on it.
                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Widths are fitted first, so the capping loop below works on each column's natural
            ' width.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            'Freeze Panes for header row
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            'Select Freeze Row Option
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            'Select A1 Cell
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            ' Any column that autofit made wider than 80 is narrowed to 80 and set to wrap, so
            ' long values grow taller instead of wider. Narrower columns are left unchanged.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next
            Call FreezeHeaderRow()
            ' In this branch the grid has rows, so whether the formatting below runs depends on
            ' Validation alone.
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If

            'Formatting
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

            ' Removing "CDate('" and then "')" from column A undoes the wrapper added while
            ' parsing, leaving the date text as it came from the reply.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart,
           SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
           ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart,
           SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
           ReplaceFormat:=False)
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try

                ' Alignment is set by column: A right, B to D left, and E to G right. Each
                ' selection starts from row 2 and is widened to whole columns. The header row is
                ' set back to left alignment further down.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                Globals.ThisAddIn.Application.Selection.EntireColumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            Try
                ' Columns F and G hold the debit and credit amounts pasted from grid cells 5 and
                ' 6, so they get Excel's built-in Comma style.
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
                ' Rows with a blank voucher type in column D are deleted. Empty types were stored
                ' as "-", so only rows that are truly blank there are removed. When there are no
                ' blank cells, SpecialCells raises an error, which is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort runs on the worksheet named by LedgerName1, which may not be the active
                ' sheet. Its keys are date (A), then voucher type (D), then voucher number (E),
                ' all ascending, with row 1 treated as the header. If no sheet has that name, the
                ' lookup throws and the sort is skipped.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlTopToBottom
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try

            Try
                ' ActShtName is set to the current sheet's name right before
                ' AddingParentAndPrimaryGroup is called.
                If Chk_Parent.Checked Or Chk_PrimaryGroup.Checked Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception

            End Try
            ' For each unchecked box, the matching header columns are removed. Each block finds a
            ' cell in row 1 whose whole content equals the given name and deletes that column.
            ' When no such header exists, Find returns Nothing, the Select throws, and nothing is
            ' deleted.
            If Chk_PrimaryGroup.Checked = False Then
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    ' The Corr-prefixed header is searched for first. Because whole-cell matching
                    ' is used, a search for one name never finds the other.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                                              LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                              SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
                                              SearchFormat:=False).Select()
                    Dim CrctColAd As String = Globals.ThisAddIn.Application.Selection.Address
                    ' REMOVEALPHA turns the address of the found cell into the text used as both
                    ' ends of the column range that is deleted.
                    CrctColAd = REMOVEALPHA(CrctColAd)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(CrctColAd & ":" & CrctColAd & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                                              LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                              SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
                                              SearchFormat:=False).Select()
                    Dim CrctColAd As String = Globals.ThisAddIn.Application.Selection.Address
                    CrctColAd = REMOVEALPHA(CrctColAd)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(CrctColAd & ":" & CrctColAd & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
            End If
            ' The parent columns go through the same find-and-delete steps, using their own header
            ' names.
            If Chk_Parent.Checked = False Then
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                                              LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                              SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
                                              SearchFormat:=False).Select()
                    Dim CrctColAd As String = Globals.ThisAddIn.Application.Selection.Address
                    CrctColAd = REMOVEALPHA(CrctColAd)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(CrctColAd & ":" & CrctColAd & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                                              LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                              SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
                                              SearchFormat:=False).Select()
                    Dim CrctColAd As String = Globals.ThisAddIn.Application.Selection.Address
                    CrctColAd = REMOVEALPHA(CrctColAd)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(CrctColAd & ":" & CrctColAd & "").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
            End If
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter started from A1 applies to the block of data around it, which is the
                ' header row plus the pasted rows.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' The fallback file used when a reply does not parse is removed once the sheet is
                ' finished. In the "No Records Found" branch it is left in place.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub


End Class
