' For each ledger ticked in Chk_SelectLedger, builds a Tally export request for that ledger's
' vouchers over an April-to-March year, cleans the reply text and parses it into parallel lists
' that fill DGV_Greater with one voucher per row. The grid is then copied through the clipboard
' onto a new worksheet named after the ledger, and that sheet is sorted, given a CumTotal running
' balance and rearranged. The steps share form fields such as Ledger, RequestXML and LedgerName1,
' the clipboard, and Excel's ActiveSheet and Selection, so each Excel step depends on what the
' step before it activated or selected. Most steps have their own empty Catch, so a failure
' usually skips only that step.
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs an active workbook in the host Excel, and gReMinVal and gReMaxVal set to the start and
    ''' end years, since all of them are read without checks. With no ledger checked, the loop body
    ''' never runs, and only the closing steps act on whatever sheet is active.
    ''' </summary>
    Private Sub VouchersInLedgers_CashPaymentGr10k()
        ' Alerts stay off so the sheet and row deletions below run without confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        DGV_Greater.Rows.Clear()
        ' Unbinding the data source leaves the grid to be filled only through Rows.Add in the
        ' parse below.
        DGV_Greater.DataSource = Nothing

        ' An exception that escapes every inner Try ends the loop, so later ledgers are not
        ' processed; control then falls through to the final EndProgressBar.
        Try
            ' Started once here. It is ended after each reply and again at labelBank, and the loop
            ' never starts it again for later ledgers.
            StartProgressBar1()

            Dim response As String = Nothing
            RequestXML = Nothing
            ' Ledger is a form-level field, so after the loop it holds the escaped name of the
            ' last checked ledger. Each pass writes the escaped form back into it, and the
            ' request, the status message and the sheet name are all built from that escaped form.
            For Each itmChecked In Chk_SelectLedger.CheckedItems
                Ledger = itmChecked.ToString

                ' Each check below runs in turn, so every listed character found is replaced. The
                ' name goes into the request unescaped otherwise, and a bare "&" makes the XML
                ' malformed.
                If Ledger.Contains("&") Then
                    ' The & must be escaped before the other replacements, since each of them
                    ' writes an & of its own. For A&B<C this step gives A&amp;B<C and the next
                    ' line gives A&amp;B&lt;C; in the other order the &lt; would come out as
                    ' &amp;lt;.
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' String.Replace returns the text unchanged when the character is absent, so these
                ' two run without a Contains check. Only &, <, >, the double quote and the
                ' accented letters below are escaped; an apostrophe stays as it is, which element
                ' content allows.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "&quot;")
                    Catch ex As Exception
                    End Try
                End If
                ' From here each listed circumflex letter is swapped for a decimal character
                ' reference of its code point, so Â becomes &#194;. The reply handling below
                ' recognises a ledger by these same references, so the two lists have to stay in
                ' step when a letter is added or removed.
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
                ' Lower-case letters follow the same pattern as the upper-case ones above. Each
                ' case needs its own check because Replace is case-sensitive.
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

                ' Always "Yes". It is sent as ExplodeNarrFlag so narrations come back in
                ' VCHLEDNARREXPLOSION.
                Dim Narr_Head_Yes_No As String = "Yes"

                Try
                    ' When neither option is checked, RequestXML is not assigned in this pass and
                    ' keeps its earlier value, which for the first ledger is the Nothing set
                    ' before the loop.
                    If Rb_TallyGateway.Checked = True Then
                        ' The range is an April to March year. With gReMinVal 2022 and gReMaxVal
                        ' 2023 the request covers 01/04/2022 to 31/03/2023. Both branches build
                        ' the same string.
                        RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" + "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" + "<ID>Ledger Vouchers</ID>" + "</HEADER>" _
                          & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" + "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" + "<LEDGERNAME>" + Ledger & "</LEDGERNAME>" & "</STATICVARIABLES>" + "<TDL>" + "<TDLMESSAGE>" + "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" _
        & "<ADD>" & " SET:ExplodeVNum :""Yes""" & "</ADD>" + "<ADD>" & " SET: ExplodeFlag :""No""" & "</ADD>" + "<ADD>" & " SET: SVFROMDATE :""01/04/" & gReMinVal & """" & "</ADD>" + "<ADD>" & " SET: SVTODATE :""31/03/" & gReMaxVal & """" & "</ADD>" & "<ADD>" & " SET:ExplodeNarrFlag :""" & Narr_Head_Yes_No & """" & "</ADD>" + "</REPORT>" + "</TDLMESSAGE>" + "</TDL>" + "</DESC>" + "</BODY>" + "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' The request asks Tally to export the Ledger Vouchers report as XML for
                        ' the one ledger in LEDGERNAME. Its TDL part modifies that report with SET
                        ' lines for the voucher-number and detail flags, the date range and the
                        ' narration flag. The name goes in already escaped, so a name containing &
                        ' arrives as &amp;.
                        RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" + "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" + "<ID>Ledger Vouchers</ID>" + "</HEADER>" _
                          & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" + "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" + "<LEDGERNAME>" + Ledger & "</LEDGERNAME>" & "</STATICVARIABLES>" + "<TDL>" + "<TDLMESSAGE>" + "<REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes"">" _
        & "<ADD>" & " SET:ExplodeVNum :""Yes""" & "</ADD>" + "<ADD>" & " SET: ExplodeFlag :""No""" & "</ADD>" + "<ADD>" & " SET: SVFROMDATE :""01/04/" & gReMinVal & """" & "</ADD>" + "<ADD>" & " SET: SVTODATE :""31/03/" & gReMaxVal & """" & "</ADD>" & "<ADD>" & " SET:ExplodeNarrFlag :""" & Narr_Head_Yes_No & """" & "</ADD>" + "</REPORT>" + "</TDLMESSAGE>" + "</TDL>" + "</DESC>" + "</BODY>" + "</ENVELOPE>"
                    End If

                    response = Nothing

                    ' Response_TallyRequest takes no arguments; RequestXML, set just above, is the
                    ' only request state this loop prepares before calling it. If it returns
                    ' Nothing, the first unguarded call on response below throws, and the Catch
                    ' shows the no-response message.
                    response = Response_TallyRequest()

                    ' Ledger now holds the escaped form, so the check looks for the reference, not
                    ' the letter. The reply shows that letter as "?" or as the replacement
                    ' character U+FFFD. Every such character anywhere in the reply is turned into
                    ' the letter, not only those inside the ledger name.
                    If Ledger.Contains("&#194;") Then
                        ' Only the first matching reference in this ElseIf chain is used. A ledger
                        ' named with both Ê and ô matches &#202; first, so every ? and U+FFFD in
                        ' the reply becomes Ê.
                        Try
                            response = response.Replace("?", "Â")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Â")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#264;") Then
                        Try
                            response = response.Replace("?", "Ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ĉ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#202;") Then
                        Try
                            response = response.Replace("?", "Ê")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ê")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#284;") Then
                        Try
                            response = response.Replace("?", "Ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ĝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#292;") Then
                        Try
                            response = response.Replace("?", "Ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ĥ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#206;") Then
                        Try
                            response = response.Replace("?", "Î")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Î")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#308;") Then
                        Try
                            response = response.Replace("?", "Ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ĵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#212;") Then
                        Try
                            response = response.Replace("?", "Ô")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ô")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#348;") Then
                        Try
                            response = response.Replace("?", "Ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ŝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#219;") Then
                        Try
                            response = response.Replace("?", "Û")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Û")
                        Catch ex As Exception
                        End Try

                    ElseIf Ledger.Contains("&#372;") Then
                        Try
                            response = response.Replace("?", "Ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ŵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#374;") Then
                        Try
                            response = response.Replace("?", "Ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ŷ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7824;") Then
                        Try
                            response = response.Replace("?", "Ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "Ẑ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#226;") Then
                        ' Lower-case references are tested only after all the upper-case ones, so
                        ' a name holding both Â and â takes the Â branch.
                        Try
                            response = response.Replace("?", "â")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "â")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#265;") Then
                        Try
                            response = response.Replace("?", "ĉ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ĉ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#234;") Then
                        Try
                            response = response.Replace("?", "ê")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ê")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#285;") Then
                        Try
                            response = response.Replace("?", "ĝ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ĝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#293;") Then
                        Try
                            response = response.Replace("?", "ĥ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ĥ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#238;") Then
                        Try
                            response = response.Replace("?", "î")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "î")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#309;") Then
                        Try
                            response = response.Replace("?", "ĵ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ĵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#244;") Then
                        Try
                            response = response.Replace("?", "ô")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ô")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#349;") Then
                        Try
                            response = response.Replace("?", "ŝ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ŝ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#251;") Then
                        Try
                            response = response.Replace("?", "û")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "û")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#373;") Then
                        Try
                            response = response.Replace("?", "ŵ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ŵ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#375;") Then
                        Try
                            response = response.Replace("?", "ŷ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ŷ")
                        Catch ex As Exception
                        End Try
                    ElseIf Ledger.Contains("&#7825;") Then
                        Try
                            response = response.Replace("?", "ẑ")
                        Catch ex As Exception
                        End Try
                        Try
                            response = response.Replace("�", "ẑ")
                        Catch ex As Exception
                        End Try
                    Else
                        ' With no reference in the name, every "?" in the whole reply is removed.
                        response = response.Replace("?", "")
                    End If

                    ' An empty envelope means the ledger has no vouchers in the range. The jump
                    ' skips all sheet work, so no sheet appears for that ledger.
                    If response.Contains("<ENVELOPE></ENVELOPE>") Then
                        Validation = "Yes"
                        GoTo labelBank
                    Else
                        Validation = "No"
                        Try
                            ' HttpReplace takes no arguments, and its exceptions are swallowed, so
                            ' a failure in it does not stop this ledger.
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                    ' This Catch covers the request building, the call, the reply clean-up and the
                    ' empty-envelope check. It restores screen updating, shows the message and
                    ' skips the ledger, so each checked ledger whose request fails shows its own
                    ' message box.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GoTo labelBank
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                Dim str As String
                str = Nothing
                str = RTxt_XML.Text
                ' From here str is the working copy of the reply. The clean-up below edits str,
                ' and the result is copied back into response once it is done.
                str = response

                ' Clipboard.SetText throws on a null or empty string. That throw is outside any
                ' inner Try, so an empty reply ends the whole run through the outer Catch.
                Clipboard.SetText(str)

                ' The sheet is added after whichever sheet is active, since the second argument of
                ' Add is After. newsheet is late bound and is reassigned to each sheet added later
                ' in the pass.
                Dim newsheet
                ' Add makes the new sheet active, so the Delete at 500 removes this same sheet.
                newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                ' Because the steps share this outer Try, a failure in any of them leaves str with
                ' only the edits made before it.
                Try
                    Try
                        ' Each CR and each LF becomes its own space. If the reply's line breaks
                        ' are CRLF, the six spaces matched below are two from the break and four
                        ' from the indentation.
                        str = str.Replace(Chr(13), " ")
                    Catch ex As Exception
                    End Try
                    Try
                        str = str.Replace(Chr(10), " ")
                    Catch ex As Exception
                    End Try

                    ' Empty date elements are dropped before parsing because the row loop at 657
                    ' runs over the date count. A blank date would otherwise add a row with
                    ' nothing behind it.
                    If str.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                        str = str.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If

                    ' Every credit amount gets an empty narration element after it, so each
                    ' voucher has exactly one VCHLEDNARREXPLOSION and NarrationHolder lines up by
                    ' index with the other lists.
                    If str.Contains("</DSPVCHCRAMT>") Then
                        str = str.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                    ' Where a real narration already followed, the inserted empty one is taken out
                    ' again. The six spaces come from the line break and indentation turned into
                    ' spaces at 462 and 466, so changing those replacements breaks this match.
                    If str.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                        ' For a voucher followed by a narration, the first replace leaves the
                        ' inserted empty pair, then six spaces, then the real narration; this step
                        ' removes the empty pair, so one narration is left. A voucher with no
                        ' narration keeps the empty pair, which the parse below records as -.
                        str = str.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception

                End Try

                response = str

                Try
                    ' Every double quote is removed from the reply, and Trim drops the spaces left
                    ' at either end by the line-break replacement.
                    response = response.Replace("""", "").Trim()
                Catch ex As Exception

                End Try

                Try
                    ' The reply was put on the clipboard above. Clearing it here empties the
                    ' clipboard before the grid is copied through it later.
                    Clipboard.Clear()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                Catch ex As Exception

                End Try

                ' The progress bar is ended here and a status window is shown instead. Ledger is
                ' still escaped at this point, so a name such as A&B shows as A&amp;B in the
                ' message.
                EndProgressBar()

                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' Comparing a String with Nothing in VB is also true for "", so an empty reply
                ' takes this branch too.
                If response = Nothing Then
                    EndProgressBar()
                Else

                    Try
                        Dim strInput As String = response
                        ' Encoded line breaks and &quot; are stripped so each narration comes out
                        ' on one line in a cell.
                        Dim Reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        ' Each match is removed with no space in its place, so Cash&#13;&#10;Paid
                        ' becomes CashPaid.
                        Dim strOuput As String = Reg.Replace(strInput, "")
                        response = strOuput
                    Catch ex As Exception

                    End Try
                End If

                Try
                    ' Control character 5 is not allowed in XML 1.0 and would make Load throw, so
                    ' it becomes a space.
                    response = response.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                ' The grid is the staging table for one ledger at a time and is emptied before
                ' each parse.
                DGV_Greater.Rows.Clear()

                Try
                    ' The document is built from the string first; if that fails, the reply is
                    ' written out through GetNewXMLFile and read back from disk. If that read also
                    ' throws, the outer Catch ends the progress bar, the grid stays empty, and the
                    ' ledger gets a No Records Found sheet.
                    Dim xmlFile As New Xml.XmlDocument
                    Try
                        ' When the string does not parse, the fallback reads test_Db.XML from
                        ' pfFolderPath after GetNewXMLFile(response). That file is deleted at 962,
                        ' but only on the Else path at 854.
                        xmlFile.Load(New StringReader(response))
                    Catch ex As Exception
                        GetNewXMLFile(response)
                        xmlFile.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    Try
                        response = response.Replace("&amp:", "&")
                    Catch ex As Exception

                    End Try
                    ' Only the root ENVELOPE is selected, so this loop runs once. Its children are
                    ' flat runs of DSPVCHDATE, DSPVCHLEDACCOUNT and so on, which are paired purely
                    ' by position.
                    Dim xmlBranch As Xml.XmlNodeList = xmlFile.DocumentElement.SelectNodes("/ENVELOPE")
                    ' The row loop reads index i of every list as the same voucher, which matches
                    ' only when each field occurs once per voucher. Writing - for empty values
                    ' keeps an empty element from dropping out of its list.
                    Dim strDate As String = Nothing
                    Dim DateHolder As New ArrayList
                    Dim strVchLedger As String = Nothing
                    Dim VchLedgerHolder As New ArrayList
                    Dim strVchType As String = Nothing
                    Dim VchTypeHolder As New ArrayList
                    Dim strVchNo As String = Nothing
                    Dim VchNoHolder As New ArrayList
                    Dim strVchDRAmt As String = Nothing
                    Dim VchDRAmtHolder As New ArrayList
                    Dim StrVchCRAmt As String = Nothing
                    Dim VchCRAMTHolder As New ArrayList
                    Dim strNarration As String = Nothing
                    Dim NarrationHolder As New ArrayList

                    For Each xmlNode As Xml.XmlNode In xmlBranch
                        ' i is declared here and reused as the counter of the row loop below.
                        Dim i As Integer = 0

                        ' SelectNodes with a bare name returns only the direct children of
                        ' ENVELOPE with that name, in document order. The same holds for each
                        ' field below.
                        Dim xmlnd_DATE As Xml.XmlNodeList = xmlNode.SelectNodes("DSPVCHDATE")
                        For Each xmlsubNodes As Xml.XmlNode In xmlnd_DATE
                            Try
                                ' The row loop's count still includes an empty date node, so the
                                ' grid gets a row for it while DateHolder is one short. Later
                                ' dates then move up one row, and the last row's date cell stays
                                ' blank.
                                If Not xmlsubNodes.InnerText = "" Then
                                    strDate = xmlsubNodes.InnerText
                                    ' The date is kept as text wrapped in CDate('...') so the
                                    ' paste at 818 does not convert it. The Replace calls at 859
                                    ' and 875 unwrap it, and Excel then reads the bare text as it
                                    ' would typed input.
                                    strDate = "CDate('" + strDate + "')"
                                    DateHolder.Add(strDate)
                                Else
                                    ' Unlike the other fields, an empty date adds nothing to its
                                    ' holder.
                                    strDate = "-"
                                End If

                            Catch ex As Exception

                            End Try
                        Next

                        Dim xmlnd_VCHLED As Xml.XmlNodeList = xmlNode.SelectNodes("DSPVCHLEDACCOUNT")
                        For Each xmlsubNodes As Xml.XmlNode In xmlnd_VCHLED
                            Try
                                strVchLedger = xmlsubNodes.InnerText
                                ' Ledger account names are added as they are, with no - for empty
                                ' text, so an empty element still keeps its place in the list.
                                VchLedgerHolder.Add(strVchLedger)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim xmlnd_VCHTYPE As Xml.XmlNodeList = xmlNode.SelectNodes("DSPVCHTYPE")
                        For Each xmlsubNodes As Xml.XmlNode In xmlnd_VCHTYPE
                            Try
                                If Not xmlsubNodes.InnerText = "" Then
                                    strVchType = xmlsubNodes.InnerText
                                Else
                                    strVchType = "-"
                                End If
                                VchTypeHolder.Add(strVchType)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim xmlnd_VCHNO As Xml.XmlNodeList = xmlNode.SelectNodes("DSPEXPLVCHNUMBER")
                        For Each xmlsubNodes As Xml.XmlNode In xmlnd_VCHNO
                            Try
                                If Not xmlsubNodes.InnerText = "" Then
                                    strVchNo = xmlsubNodes.InnerText
                                    ' The first six characters and then the last character are cut
                                    ' from the explained number. A value too short for this
                                    ' throws, and nothing is added for that voucher, so later
                                    ' numbers shift one row up against their dates.
                                    strVchNo = strVchNo.Remove(0, 6)
                                    ' For a 10-character value, Remove(0, 6) leaves 4 characters,
                                    ' and after Trim the last one is dropped, leaving 3. The
                                    ' length comes from the trimmed text, so trailing spaces go
                                    ' along with the last visible character. A value of exactly
                                    ' six characters leaves empty text, and Remove(-1) then
                                    ' throws.
                                    strVchNo = strVchNo.Trim.Remove(strVchNo.Trim.Length - 1)
                                Else
                                    strVchNo = "-"
                                End If
                                VchNoHolder.Add(strVchNo)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim xmlnd_VCHDR As Xml.XmlNodeList = xmlNode.SelectNodes("DSPVCHDRAMT")
                        For Each xmlsubNodes As Xml.XmlNode In xmlnd_VCHDR
                            Try
                                strVchDRAmt = xmlsubNodes.InnerText
                                ' Every minus sign is stripped, so debits are positive. Credits
                                ' are kept as received.
                                strVchDRAmt = strVchDRAmt.Replace("-", "")
                                ' For example, -1500.00 is stored as 1500.00; a hyphen anywhere
                                ' else in the text is removed as well.
                                VchDRAmtHolder.Add(strVchDRAmt)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim xmlnd_VCHCR As Xml.XmlNodeList = xmlNode.SelectNodes("DSPVCHCRAMT")
                        For Each xmlsubNodes As Xml.XmlNode In xmlnd_VCHCR
                            Try
                                StrVchCRAmt = xmlsubNodes.InnerText
                                ' Credit amounts are stored exactly as received, including any
                                ' sign, and an empty element stores empty text.
                                VchCRAMTHolder.Add(StrVchCRAmt)
                            Catch ex As Exception

                            End Try
                        Next
                        Try
                            Dim xmlnd_Narration As Xml.XmlNodeList = xmlNode.SelectNodes("VCHLEDNARREXPLOSION")
                            For Each xmlsubNodes As Xml.XmlNode In xmlnd_Narration
                                Try
                                    If Not xmlsubNodes.InnerText = "" Then
                                        strNarration = xmlsubNodes.InnerText
                                    Else
                                        strNarration = "-"
                                    End If
                                    ' Empty narrations, including the empty pairs inserted before
                                    ' parsing, are stored as -, so a voucher without narration
                                    ' shows - in the grid.
                                    NarrationHolder.Add(strNarration)
                                Catch ex As Exception

                                End Try
                            Next
                        Catch ex As Exception

                        End Try

                        ' Rows are driven by the date count alone. Every holder is read by
                        ' position, so a list with fewer items leaves cells empty and a longer one
                        ' is cut off.
                        For i = 0 To xmlnd_DATE.Count - 1
                            ' Cells 0 to 6 take date, ledger account, voucher type, number, debit,
                            ' credit and narration, and cell 10 takes the narration again. Cells 7
                            ' to 9 are not written here.
                            DGV_Greater.Rows.Add()
                            ' Each cell has its own Try so an index past the end of a shorter
                            ' ArrayList leaves that cell blank instead of dropping the whole row.
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(0).Value = DateHolder(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(1).Value = VchLedgerHolder(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(2).Value = VchTypeHolder(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(3).Value = VchNoHolder(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(4).Value = VchDRAmtHolder(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(5).Value = VchCRAMTHolder(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(6).Value = NarrationHolder(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_Greater.Rows(DGV_Greater.RowCount - 1).Cells(10).Value = NarrationHolder(i)
                            Catch ex As Exception

                            End Try
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                End Try

                ' With no rows, the sheet gets only "No Records Found", and GoTo labelBank moves on
                ' to the next checked ledger.
                If DGV_Greater.RowCount = 0 Then
                    EndProgressBar()

                    ' A fresh sheet is added for the message, since the sheet added for the reply
                    ' was deleted earlier in this pass.
                    newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Try

                        ' Only &amp; and &quot; are turned back into characters. &lt;, &gt; and
                        ' the numeric references stay in the text passed on to the two cleaning
                        ' helpers.
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))

                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")

                        Try
                            ' Excel sheet names are limited to 31 characters. Substring throws for
                            ' shorter names, and the Catch keeps the name as it is.
                            LedgerName1 = LedgerName1.Substring(0, 31)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        ' Excel rejects a sheet name that is already used in the workbook, so a
                        ' second ledger that cleans to the same name goes into the Catch.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1

                    Catch ex As Exception
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))

                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")

                        Try
                            ' The fallback keeps at most 20 characters so that, with _ and a
                            ' millisecond value of up to three digits, the name is at most 24
                            ' characters before RemoveSpecialCharacters runs.
                            LedgerName1 = LedgerName1.Substring(0, 20)
                        Catch ex1 As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        ' Two sheets named within the same millisecond value still collide. Then
                        ' the rename throws from inside this Catch.
                        LedgerName1 = LedgerName1 & "_" & Now.Millisecond

                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    End Try

                    ' Every sheet made here is recorded in Ary_PaymentAndReceiptShtNames.
                    Ary_PaymentAndReceiptShtNames.Add(LedgerName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' The message goes in A1 in bold, and the jump below skips all formatting,
                    ' sorting and balance steps for this ledger.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                    GoTo labelBank
                End If

                Globals.ThisAddIn.Application.ActiveWorkbook.Activate()

                ' This sheet receives the ledger's data, and every later step in this pass works
                ' on it as the active sheet.
                newsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Filename1 As String = GFName
                Try
                    ' If ListOfSheetNames throws, the whole naming block is skipped. The sheet
                    ' keeps the name Excel gave it, nothing is added to
                    ' Ary_PaymentAndReceiptShtNames, and LedgerName1 keeps its value from before.
                    SheetFileName = ListOfSheetNames(Filename1)
                    Try
                        ' Same naming rules as for the No Records sheet: entities reversed, the
                        ' name cleaned, spaces turned into underscores and the result cut to 31
                        ' characters. When the rename fails, the 20-character plus millisecond
                        ' fallback is used.
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))

                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")

                        Try
                            LedgerName1 = LedgerName1.Substring(0, 31)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1

                    Catch ex As Exception
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))

                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")

                        Try
                            LedgerName1 = LedgerName1.Substring(0, 20)
                        Catch ex1 As Exception
                            LedgerName1 = LedgerName1
                        End Try

                        LedgerName1 = LedgerName1 & "_" & Now.Millisecond

                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    End Try

                    ' The name is recorded whichever branch set it, but a throw from the rename
                    ' inside the Catch skips this line.
                    Ary_PaymentAndReceiptShtNames.Add(LedgerName1)
                Catch ex As Exception
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                Dim X As Integer = 0
                For X = 0 To DGV_Greater.Columns.Count - 1
                    ' Row 1 takes each grid column's header text, one per column from A onward.
                    ' The grid has at least 11 columns, since cell 10 is written above, so this
                    ' fills at least A1 through K1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, X + 1) = DGV_Greater.Columns(X).HeaderText.ToString
                Next X

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The grid goes through the clipboard as tab-separated Unicode text without
                    ' headers, because row 1 already holds them. The user's clipboard content is
                    ' replaced, and Windows Forms clipboard calls need an STA thread.
                    DGV_Greater.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    ' SelectAll is needed because GetClipboardContent copies only the selected
                    ' cells, one tab-separated line per row.
                    DGV_Greater.SelectAll()
                    Dim GetText As String = TryCast(DGV_Greater.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(GetText, TextDataFormat.UnicodeText)

                    ' The paste area starts at A2 and spans RowCount rows, so the last row is
                    ' RowCount + 1.
                    .Range("A2:" & ConvertToLetter(DGV_Greater.ColumnCount) & DGV_Greater.RowCount + 1, misValue).Select()
                    ' Pasting into a selection sized to the grid places grid column 1 in A and the
                    ' first data row in row 2.
                    .Paste()
                    Clipboard.Clear()
                End With
                ' releaseObject1 receives the late-bound sheet reference; the steps after it still
                ' reach the sheet through ActiveSheet.
                releaseObject1(xlWorkSheet)

                With Globals.ThisAddIn.Application.ActiveSheet

                    .Tab.ColorIndex = 33
                    .columns.autofit()
                    ' The used range is aligned first. The header row then gets its own centring
                    ' below, which overrides these settings for row 1.
                    .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    .Rows(2).Select()
                    ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
                    .Application.ActiveWindow.FreezePanes = True
                    .cells(1, 1).select
                    With .Cells(1, 1)
                        .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    End With

                    .cells(1, 1).EntireRow.font.bold = True

                    .columns.autofit()
                End With
                For rowIndex As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, rowIndex + 1).entirecolumn.select

                    ' Widths over 80 are capped with wrapping so long narrations do not make a
                    ' column unreadable.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, rowIndex + 1).entirecolumn.WrapText = True
                    End If
                    ' Each pass ends with row 1 of its column selected, so after the loop the last
                    ' used column's header cell is active.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, rowIndex + 1).select

                Next

                ' In the usual path Validation is "No" and rows exist, so the Else branch runs.
                ' Both branches unwrap the date text.
                If DGV_Greater.RowCount = 0 Or Validation = "Yes" Then
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                        With Globals.ThisAddIn.Application.Selection
                            ' Column A is selected first so that Replace works only on it. With
                            ' xlPart, CDate(' is cut from CDate('D'), leaving D') for the next
                            ' Replace.
                            .Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                     SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
                                     SearchFormat:=False, ReplaceFormat:=False)
                        End With
                        With Globals.ThisAddIn.Application.Selection
                            .Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                     SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
                                     SearchFormat:=False, ReplaceFormat:=False)
                        End With
                    Catch ex As Exception

                    End Try
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                    ' The same unwrapping as in the other branch, but here with no Try of its own,
                    ' so a failure goes to the outer Catch and ends the run for all remaining
                    ' ledgers.
                    With Globals.ThisAddIn.Application.Selection
                        .Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                 SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
                                 SearchFormat:=False, ReplaceFormat:=False)
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                 SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
                                 SearchFormat:=False, ReplaceFormat:=False)
                    End With
                    Try
                        ' HormoniseColName runs on the active data sheet here and again after the
                        ' row clean-up below.
                        HormoniseColName()
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter is applied with A1 selected, so it covers the block of data
                        ' around A1.
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        ' Alignments by column: A right, B and C left, D to F right, G and H left.
                        ' Selecting a row 2 range and widening it with EntireColumn sets whole
                        ' columns at once.
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Catch ex As Exception

                    End Try
                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                        ' E and F are the debit and credit columns as pasted. The built-in Comma
                        ' style gives them thousands separators.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Catch ex As Exception

                    End Try
                    Try

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        Globals.ThisAddIn.Application.Selection.EntireRow.Select
                        ' Row 1 is then left-aligned as a whole, which replaces the centring set
                        ' on it earlier.
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Catch ex As Exception
                    End Try

                    'Sort Dates
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        ' Worksheets(LedgerName1) finds the sheet only if the rename above
                        ' succeeded. Otherwise the lookup throws and the sort is skipped.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        ' Sorts by date, then by column E, over the whole sheet with row 1 as the
                        ' header.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), _
              SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), _
                        SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                            ' The sort range is the whole sheet grid, from A1 to the last Excel
                            ' column and row, with row 1 treated as headers.
                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = Excel.XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Excel.XlSortOrientation.xlSortColumns
                            .SortMethod = Excel.XlSortMethod.xlPinYin

                            .Apply()
                        End With
                    Catch ex As Exception

                    End Try

                    Try
                        ' The file is removed once the sheet is built, and the File.Exists check
                        ' keeps a missing file from being an error.
                        If File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                            File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception
                    End Try

                End If

                Try
                    ' Rows with a blank in column C are removed. SpecialCells throws when no blank
                    ' cell exists, and the Catch skips the step.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Try
                    HormoniseColName()
                Catch ex As Exception

                End Try

                FreezeHeaderRow()

                Try
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

                ' Toggling twice drops the filter set at 890 and lays a fresh one over the current
                ' used range. AutoFilter.Sort at 1012 needs that filter; without it the sort
                ' throws and is skipped.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    ' The active sheet's own name is read here, so this lookup finds the sheet
                    ' even when the rename did not take place.
                    Dim strShtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' strFulltRange is the used row count, so with 250 used rows the sort keys are
                    ' A2:A250 and D2:D250.
                    Dim strFulltRange As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.count

                    ' An address like "$A$1:$J$250" becomes "A1:J250", and the second part "J250"
                    ' ends the selection. A one-cell used range has no colon, so Str_Spliter(1)
                    ' throws.
                    Dim strFullRange1 As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    strFullRange1 = strFullRange1.Replace("$", "")

                    Dim Str_Spliter() As String = strFullRange1.Split(":")
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & Str_Spliter(1).ToString).Select
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strShtName).AutoFilter.Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strShtName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & strFulltRange), _
                    SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strShtName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & strFulltRange), _
                                    SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    ' The sort applies to the rows under the AutoFilter, ordering by column A and
                    ' then by column D, with row 1 kept as the header.
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(strShtName).AutoFilter.Sort
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.XlSortOrientation.xlSortColumns
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Dim LstrowNo As Integer
                ' Taken before the opening and closing rows are moved. Both the closing row's
                ' target and the "CB" label rely on it.
                LstrowNo = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                ' Everything from the OB move to the removal of balance rows sits in this Try.
                ' Each step also has its own Try, so one failing step does not stop the next.
                Try
                    ' To find Ob 1st
                    Try
                        ' Selecting column C leaves C1 as the active cell, so Find searches from
                        ' C2 downward and reaches C1 last.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select
                        With Globals.ThisAddIn.Application.Selection
                            ' A whole-cell, case-insensitive match on "OB" in column C. When
                            ' nothing is found, Find returns Nothing, .Select throws, and no row
                            ' is moved.
                            .Find(What:="OB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                                Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                                SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, _
                                MatchCase:=False, SearchFormat:=False).Select()
                        End With
                        ' Address returns the found cell in absolute form, such as $C$10.
                        Dim OBRecord As String = Globals.ThisAddIn.Application.Selection.Address
                        OBRecord = REMOVENUMERICAadhar(OBRecord)
                        ' The result is used as a row number. "2" means the opening row already
                        ' sits at the first data row.
                        If OBRecord = "2" Then

                        Else
                            ' Cutting the row and inserting it at row 2 puts the opening balance
                            ' first.
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(OBRecord & ":" & OBRecord).Select
                            ' Cut followed by Insert at row 2 moves the row. With OB at row 10,
                            ' rows 2 to 9 shift down to 3 to 10 and OB lands at row 2.
                            Globals.ThisAddIn.Application.Selection.Cut
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown)
                        End If

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select
                        With Globals.ThisAddIn.Application.Selection
                            ' If no CB cell exists, Find returns Nothing, .Select throws, and no
                            ' row is moved, as with OB.
                            .Find(What:="CB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                                Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, _
                                SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, _
                                MatchCase:=False, SearchFormat:=False).Select()
                        End With

                        Dim CBRecord As String = Globals.ThisAddIn.Application.Selection.Address
                        CBRecord = REMOVENUMERICAadhar(CBRecord)

                        Globals.ThisAddIn.Application.ActiveSheet.Rows(CBRecord & ":" & CBRecord).Select
                        Globals.ThisAddIn.Application.Selection.Cut
                        ' Inserting one row below the last used row moves the closing row to the
                        ' end. With LstrowNo 50 and CB at row 30, the row lands at 50 after the
                        ' rows between shift up.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(LstrowNo + 1 & ":" & LstrowNo + 1).Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                    Catch ex As Exception
                    End Try

                    Try
                        ' When the OB row now heads the data (type "OB" in C2), rows 2 and LstrowNo
                        ' are labelled OB and CB in column B, and their G and H cells are cleared;
                        ' otherwise those rows are vouchers and stay as they are.
                        If Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value <> "OB" Then Exit Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" & LstrowNo).Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CB"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" & LstrowNo).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G" & LstrowNo).Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H" & LstrowNo).Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                    Catch ex As Exception

                    End Try

                    Try
                        ' A row count despite the name. With 50 used rows, G2:G49 get totals and
                        ' the last row is left out.
                        Dim XcolumnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        XcolumnCount = XcolumnCount - 1

                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
                        ' Inserting at G pushes G and every column to its right one place right,
                        ' so the new CumTotal column sits straight after the credit column. RC[-2]
                        ' and RC[-1] then point at E and F.
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, _
                            CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                        ' G2 is debit minus credit on its own row. Each following row adds its
                        ' debit and subtracts its credit from the row above. For example, 500
                        ' debit gives 500, then 200 credit gives 300.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select
                        ' With only G3 to fill, AutoFill onto itself would throw, so it is
                        ' skipped.
                        If XcolumnCount = 3 Then
                        Else
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G3:G" & XcolumnCount))
                        End If
                        ' Pasting values back into G2 over the same range replaces each formula
                        ' with its current result in place.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & XcolumnCount).Select()
                        ' Formulas are turned into values. The row deletions at 1161 would
                        ' otherwise leave #REF! in totals that point at removed rows.
                        Globals.ThisAddIn.Application.Selection.Copy
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, _
                                                                             SkipBlanks:=False, Transpose:=False)
                        ' Turning CutCopyMode off ends Excel's copy mode after the paste, so the
                        ' column Cut steps below start from a clear state.
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.AutoFit

                    Catch ex As Exception

                    End Try

                    Try
                        ' These column moves refer to fixed letters and assume the layout built
                        ' above. Any column added earlier shifts what each step touches.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:K").Delete
                        ' After J and K are removed, J1 gets the heading Narration. Then the whole
                        ' of column J is cut and inserted at G, pushing G onward one place right.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Narration"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").Select
                        Globals.ThisAddIn.Application.Selection.Cut
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                    Catch ex As Exception
                    End Try

                    Try
                        'Bring Amt Columns Next to Narration
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
                        Globals.ThisAddIn.Application.Selection.Cut
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Catch ex As Exception
                    End Try

                    Try
                        'Remove Opening and Closing Balance Entries
                        Dim LastRowno As Integer
                        LastRowno = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ' The filter range runs from A1 to J of the last used row. With 80 used
                        ' rows it is $A$1:$J$80, and rows 2 to 80 form the selection that is
                        ' deleted.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRowno).Select
                        ' Filters column B for opening or closing balance rows (case-insensitive).
                        ' With the filter on, deleting the selected rows removes only the visible
                        ' ones, and ShowAllData brings back the rest.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$J$" & LastRowno).AutoFilter(Field:=2, Criteria1:="=Opening Balance", Operator:= _
                            Excel.XlAutoFilterOperator.xlOr, Criteria2:="=Closing balance")
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData

                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Catch ex As Exception
                End Try

' Target of the jumps for ledgers with no vouchers, a failed request or no rows. It ends the
' progress bar and moves on to the next ledger.
labelBank:
                EndProgressBar()
            Next

            ' These steps act only on the active sheet, which is the last one created.
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try

            Try
                EmpRow()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try

        ' Runs after the outer Try as well, so the progress bar is ended even when an exception
        ' cut the loop short.
        EndProgressBar()
    End Sub
End Class
