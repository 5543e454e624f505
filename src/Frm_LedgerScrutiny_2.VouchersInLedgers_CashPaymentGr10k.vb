' For each ledger ticked in Chk_SelectLedger, builds an XML export request, fetches the reply
' through Response_TallyRequest, cleans the text and parses the voucher fields into
' DGV_LedVch_Summary. The grid is then copied through the clipboard onto a new worksheet named
' after the ledger. That sheet is sorted, its OB row is moved to row 2 and its CB row to the last
' used row, a CumTotal running balance is added, and the Narration column is moved. State passes
' through members declared outside this method rather than through arguments: Ledger, RequestXML,
' Validation, LedgerName1, the grid and the system clipboard. Every ledger, whether skipped or
' built, ends at the LastLine label.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

#Region "PAYMENT"

#Region "GreaterThan 10K DEBIT"

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its inputs are the form's controls: the checked
    ''' ledgers, the two request radio buttons and the two date pickers. Its output is one worksheet
    ''' per ledger, each added after the sheet that is active at the time, plus the names appended
    ''' to Ary_PaymentAndReceiptShtNames.
    ''' </summary>
    Private Sub VouchersInLedgers_CashPaymentGr10k()
        ' Screen updating and alerts are off for the run, so the many Select calls do not redraw
        ' and sheet deletes do not prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' This Try spans the whole ledger loop and the final formatting. An exception that reaches
        ' its catch ends the run there, so no ledger after the failing one gets a sheet.
        Try
            ' Called once before the loop. EndProgressBar is then called at LastLine for each
            ' ledger, and once more after this Try.
            StartProgressBar1()

            Dim ResponseXML As String = Nothing
            ' RequestXML is declared outside this method and is cleared once here, not once per
            ' ledger. If neither Rb_TallyGateway nor Rb_Custom is checked, no request is built. A
            ' ledger then reuses the previous ledger's request, or Nothing for the first ledger.
            RequestXML = Nothing

            For Each Ledger_New In Chk_SelectLedger.CheckedItems
                ' Each checked item's ToString is taken as the ledger name. Ledger is declared
                ' outside this method, so after the loop it still holds the escaped form of the
                ' last name.
                Ledger = Ledger_New.ToString

                ' The ledger name is placed unescaped inside the request XML, so "&" must become
                ' "&amp;" and a double quote "&quot;". Each check below runs in turn, so every
                ' listed character found in the name is rewritten.
                If Ledger.Contains("&") = True Then
                    Try
                        ' The & replacement must come before the entity replacements below,
                        ' because each of those inserts an & of its own. Run later, it would turn
                        ' &#194; into &amp;#194;. Example: a name R&D becomes R&amp;D.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                If Ledger.Contains(Chr(34)) = True Then
                    Try
                        Ledger = Ledger.Replace(Chr(34), "&quot;")
                    Catch ex As Exception

                    End Try
                End If
                ' Each listed character is swapped for its decimal character reference, so Â, code
                ' 194, becomes &#194;. The same entity strings are tested again after the reply
                ' arrives, to decide which character to put back into it.
                If Ledger.Contains("Â") = True Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĉ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ê") = True Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĝ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĥ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Î") = True Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ĵ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ô") = True Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ŝ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Û") = True Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ŵ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ŷ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("Ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("â") = True Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĉ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ê") = True Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĝ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĥ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("î") = True Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ĵ") = True Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ô") = True Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ŝ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("û") = True Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ŵ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ŷ") = True Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try

                End If
                If Ledger.Contains("ẑ") = True Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                ' ExplodeNarr is the value of ExplodeNarrFlag in both request variants. It is
                ' always Yes in this method.
                Dim ExplodeNarr As String = "Yes"

                Try
                    ' At most one request is built, chosen by the radio buttons. Both variants
                    ' name the Ledger Vouchers report, place the escaped name inside LEDGERNAME,
                    ' and add ExplodeVNum Yes and ExplodeFlag No. Only the Rb_Custom variant adds
                    ' the date range taken from Dtp_StartDate_Ext and Dtp_EndDate_Ext.
                    If Rb_TallyGateway.Checked = True Then
                        ' The gateway request sends no date range. The Custom request adds
                        ' SVFROMDATE and SVTODATE built as day/month/year without zero padding,
                        ' for example day 5 and month 4 give 5/4/ followed by the year.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" + Ledger + "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET:ExplodeNarrFlag :""" + ExplodeNarr + """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


                    ElseIf Rb_Custom.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" + Ledger + "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" + CStr(Dtp_StartDate_Ext.Value.Day) + "/" + CStr(Dtp_StartDate_Ext.Value.Month) + "/" + CStr(Dtp_StartDate_Ext.Value.Year) + """</ADD><ADD> SET: SVTODATE :""" + CStr(Dtp_EndDate_Ext.Value.Day) + "/" + CStr(Dtp_EndDate_Ext.Value.Month) + "/" + CStr(Dtp_EndDate_Ext.Value.Year) + """</ADD><ADD> SET:ExplodeNarrFlag :""" + ExplodeNarr + """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                    ResponseXML = Nothing
                    ' Response_TallyRequest is called with no arguments right after RequestXML is
                    ' assigned, so the request has to be built before this call. If the result is
                    ' Nothing, either the unguarded Replace or the Contains test below throws.
                    ' Both cases end in the catch that reports no response.
                    ResponseXML = Response_TallyRequest()

                    ' This runs when the ledger name was sent with a numeric entity. Every "?" and
                    ' every U+FFFD replacement character in the whole response is then turned into
                    ' that one character, not just those inside the ledger name.
                    If Ledger.Contains("&#194;") = True Then
                        Try
                            ' The chain uses ElseIf, so only the first entity found, in the listed
                            ' order, is used. Example: a name holding both Â and â matches &#194;
                            ' first, so every ? and U+FFFD in the reply becomes Â.
                            ResponseXML = ResponseXML.Replace("?", "Â")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Â")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#264;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#202;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ê")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#284;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#292;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ĥ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#206;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Î")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#308;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ĵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#212;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ô")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ô")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#348;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#219;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Û")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#372;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ŵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#374;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7824;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "Ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "Ẑ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#226;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "â")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "â")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#265;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ĉ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ĉ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#234;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ê")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ê")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#285;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ĝ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ĝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#293;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ĥ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ĥ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#238;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "î")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "î")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#309;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ĵ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ĵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#244;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ô")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ô")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#349;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ŝ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ŝ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#251;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "û")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "û")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#373;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ŵ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ŵ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#375;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ŷ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ŷ")
                        Catch ex As Exception

                        End Try
                    ElseIf Ledger.Contains("&#7825;") = True Then
                        Try
                            ResponseXML = ResponseXML.Replace("?", "ẑ")
                        Catch ex As Exception

                        End Try
                        Try
                            ResponseXML = ResponseXML.Replace("�", "ẑ")
                        Catch ex As Exception

                        End Try
                    Else
                        ' When the ledger name had none of the listed characters, every "?" in the
                        ' response is removed.
                        ResponseXML = ResponseXML.Replace("?", "")
                    End If
                    ' An empty envelope marks the ledger as having no data. GoTo LastLine skips
                    ' sheet building for it, and the loop moves on to the next checked ledger.
                    If ResponseXML.Contains("<ENVELOPE></ENVELOPE>") = True Then
                        ' Validation is declared outside this method. It is set to No on every
                        ' ledger that returns data, so it only reflects the current ledger.
                        Validation = "Yes"
                        GoTo LastLine
                    Else
                        Validation = "No"
                    End If
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' This catch covers request building, the call, the character restoring and
                    ' the empty-envelope test. It turns ScreenUpdating back on, and nothing later
                    ' in this method turns it off again, so screen updating stays on for the
                    ' ledgers that follow.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The jump leaves the Catch block for the label at the end of the loop body.
                    ' The failing ledger gets no sheet and no entry in
                    ' Ary_PaymentAndReceiptShtNames.
                    GoTo LastLine
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


                Dim Transactions As String = Nothing
                Transactions = RTxt_XML.Text
                ' From here the text is edited as Transactions. It is handed back to ResponseXML
                ' once the narration placeholders are in place.
                Transactions = ResponseXML


                ' The reply text is put on the clipboard here and the clipboard is cleared again
                ' before parsing. The grid copy further down puts the sheet data on the same
                ' clipboard.
                Clipboard.SetText(Transactions)
                ' The sheet added here becomes the active sheet and is the one deleted at the
                ' ActiveSheet.Delete below.
                Dim NewSht_Transactions = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Try
                    ' CR and LF each become one space instead of being removed. A CRLF pair
                    ' therefore turns into two spaces, and the original indentation still counts
                    ' toward the spacing.
                    Transactions = Transactions.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    Transactions = Transactions.Replace(vbLf, " ")
                Catch ex As Exception

                End Try

                Try
                    ' Empty date elements are removed before parsing. Empty dates are never added
                    ' to Ary_Voucher_Date, while the row loop counts date nodes. Leaving them in
                    ' would shift dates against the other columns.
                    If Transactions.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                        Transactions = Transactions.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                    End If
                Catch ex As Exception

                End Try
                Try
                    If Transactions.Contains("</DSPVCHCRAMT>") = True Then

                        ' An empty narration element is appended after every credit amount, so
                        ' vouchers without a narration still produce one entry and stay aligned by
                        ' index.
                        Transactions = Transactions.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Where a real narration already follows, the inserted empty one is removed
                    ' again. The match needs exactly six spaces between the elements. That spacing
                    ' comes from the CR and LF being turned into spaces above. Any other
                    ' indentation leaves both elements in place.
                    If Transactions.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                        ' Example: a credit element, followed by the inserted empty narration, six
                        ' spaces and a real narration, keeps only the real one. That voucher still
                        ' yields exactly one VCHLEDNARREXPLOSION.
                        Transactions = Transactions.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                    End If
                Catch ex As Exception

                End Try

                ResponseXML = Transactions

                Try
                    ' Every literal double quote is removed and the outer whitespace is trimmed
                    ' before parsing. Quotes in the ledger name were sent as &quot;, and any
                    ' &quot; entities left in the text are removed by the regex below.
                    ResponseXML = ResponseXML.Replace(Chr(34), "").Trim()
                Catch ex As Exception

                End Try
                Try
                    ' The clipboard is emptied here, before the grid copy later in this ledger
                    ' puts the sheet data on it.
                    Clipboard.Clear()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' DisplayAlerts is set to False again right before the delete, so Excel does
                    ' not ask for confirmation when the sheet is removed.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete
                Catch ex As Exception

                End Try
                ' The progress bar is ended before processThread.Show puts up the extraction
                ' message for this ledger.
                EndProgressBar()

                processThread.Show("Extracting " + Ledger + " Transactions...Please wait...")
                ' In Visual Basic, comparing a String to Nothing is also true for an empty string,
                ' so both skip the entity clean-up.
                If ResponseXML = Nothing Then
                    EndProgressBar()
                Else
                    Try
                        Dim input As String = ResponseXML
                        ' Encoded line breaks and &quot; are removed so narration text lands on a
                        ' single line in each cell and carries no quote entities.
                        Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        ' Example: text containing &#13;&#10; loses the whole pair in one match,
                        ' because that alternative is tried first. A lone &#10; or &#13; is
                        ' removed by the later alternatives.
                        Dim result As String = rgx.Replace(input, "")

                        ResponseXML = result

                    Catch ex As Exception

                    End Try
                End If

                Try
                    ' Character 5 is not allowed in XML 1.0. Leaving it in makes XmlDocument.Load
                    ' reject the response.
                    ResponseXML = ResponseXML.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try

                ' The grid is cleared for every ledger, so each sheet gets only the rows parsed
                ' from this ledger's reply. The grid's columns and headers stay in place.
                DGV_LedVch_Summary.Rows.Clear()

                Try
                    Dim Doc As New Xml.XmlDocument

                    Try
                        ' If the text cannot be loaded directly, GetNewXMLFile is called and
                        ' test_Db.XML is loaded instead. That file is deleted only in the
                        ' formatting branch further down.
                        Doc.Load(New StringReader(ResponseXML))
                    Catch ex As Exception
                        ' The Load that follows reads test_Db.XML under pfFolderPath rather than
                        ' the string. If that Load also throws, the catch at the end of parsing
                        ' ends the progress bar and the grid stays empty. That outcome leads to
                        ' the No Records Found sheet.
                        GetNewXMLFile(ResponseXML)
                        Doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Try
                        ResponseXML = ResponseXML.Replace("&amp:", "&")
                    Catch ex As Exception

                    End Try
                    ' This selects the single ENVELOPE root. The voucher fields are flat siblings
                    ' under it, so the i-th element of each list below is treated as belonging to
                    ' the same voucher.
                    Dim selectedNode As Xml.XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")

                    Dim Dt_Voucher_Date As String = Nothing
                    ' There is one ArrayList per grid column, created once per ledger. They are
                    ' filled in document order, and only the date list leaves out empty values.
                    Dim Ary_Voucher_Date As New System.Collections.ArrayList

                    Dim Ledger_Particular_Def As String = Nothing
                    Dim Ary_Ledger_Particular_Def As New System.Collections.ArrayList

                    Dim Vch_Type_Def As String = Nothing
                    Dim Ary_Vch_Type_Def As New System.Collections.ArrayList

                    Dim Vch_No_Exp As String = Nothing
                    Dim Ary_Exp_Vch_No_Def As New System.Collections.ArrayList

                    Dim Vch_Debit_Def As String = Nothing
                    Dim Ary_Vch_Debit_Def As New System.Collections.ArrayList

                    Dim Vch_Credit_Def As String = Nothing
                    Dim Ary_Vch_Credit_Def As New System.Collections.ArrayList

                    Dim Vch_Narration_Def As String = Nothing
                    Dim Ary_Vch_Narration_Def As New System.Collections.ArrayList

                    For Each node As Xml.XmlNode In selectedNode
                        Dim Av_Dv_Data As Integer
                        Av_Dv_Data = 0
                        ' SelectNodes with a bare name returns the DSPVCHDATE children of ENVELOPE
                        ' in document order. The Count of this node list, not the size of
                        ' Ary_Voucher_Date, later sets the number of grid rows.
                        Dim selectedNode_DateVch_Date As Xml.XmlNodeList = node.SelectNodes("DSPVCHDATE")
                        For Each Node_DateVch_Date As Xml.XmlNode In selectedNode_DateVch_Date
                            Try
                                If Node_DateVch_Date.InnerText <> "" Then
                                    Dt_Voucher_Date = Node_DateVch_Date.InnerText
                                    ' Dates are stored as the text CDate('...'). The column A
                                    ' Replace calls later strip the wrapper, leaving only the
                                    ' inner date text in the cell.
                                    Dt_Voucher_Date = "CDate('" + Dt_Voucher_Date + "')"
                                    Ary_Voucher_Date.Add(Dt_Voucher_Date)
                                Else
                                    Dt_Voucher_Date = "-"
                                End If

                            Catch ex As Exception

                            End Try
                        Next

                        Dim selectedNode_Vch_Ledger As Xml.XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                        For Each Node_Vch_Ledger As Xml.XmlNode In selectedNode_Vch_Ledger
                            Try
                                ' Empty account names are added as empty strings, so this list
                                ' keeps one entry per DSPVCHLEDACCOUNT node.
                                Ledger_Particular_Def = Node_Vch_Ledger.InnerText
                                Ary_Ledger_Particular_Def.Add(Ledger_Particular_Def)

                            Catch ex As Exception

                            End Try
                        Next


                        Dim selectedNode_Vch_Type As Xml.XmlNodeList = node.SelectNodes("DSPVCHTYPE")
                        For Each Node_Vch_Type As Xml.XmlNode In selectedNode_Vch_Type
                            Try
                                If Node_Vch_Type.InnerText <> "" Then
                                    Vch_Type_Def = Node_Vch_Type.InnerText
                                Else
                                    Vch_Type_Def = "-"
                                End If
                                ' Empty types become "-", so they are still counted. A "-" cell is
                                ' not blank, so these rows survive the later delete of rows with a
                                ' blank column C.
                                Ary_Vch_Type_Def.Add(Vch_Type_Def)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim selectedNode_Vch_No_Exp As Xml.XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")
                        For Each Node_Vch_No_Exp As Xml.XmlNode In selectedNode_Vch_No_Exp
                            Try
                                If Node_Vch_No_Exp.InnerText <> "" Then
                                    Vch_No_Exp = Node_Vch_No_Exp.InnerText
                                    ' The first 6 characters are dropped, then the value is
                                    ' trimmed and its last character removed. The length is taken
                                    ' after trimming. Example: a 10-character value keeps
                                    ' characters 7 to 9. A value under 6 characters throws, the
                                    ' catch swallows it, and no entry is added to the list.
                                    Vch_No_Exp = Vch_No_Exp.Remove(0, 6)
                                    Vch_No_Exp = Vch_No_Exp.Trim.Remove(Vch_No_Exp.Trim.Length - 1)
                                Else
                                    Vch_No_Exp = "-"
                                End If
                                ' This is reached only when both Remove calls succeed or the text
                                ' was empty. A value of exactly 6 characters also throws, since
                                ' the trimmed remainder is empty and Remove is given index -1.
                                Ary_Exp_Vch_No_Def.Add(Vch_No_Exp)
                            Catch ex As Exception

                            End Try
                        Next


                        Dim selectedNode_DREmp_Name As Xml.XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                        For Each Node_DREmp_Name As Xml.XmlNode In selectedNode_DREmp_Name
                            Try
                                Vch_Debit_Def = Node_DREmp_Name.InnerText
                                ' Minus signs are stripped from debits only. Credits are kept
                                ' exactly as returned.
                                Vch_Debit_Def = Vch_Debit_Def.Replace("-", "")
                                ' Example: -1500.00 is stored as 1500.00. Every minus sign in the
                                ' text is removed, not only a leading one.
                                Ary_Vch_Debit_Def.Add(Vch_Debit_Def)
                            Catch ex As Exception

                            End Try
                        Next

                        Dim selectedNode_CRLedger_Name As Xml.XmlNodeList = node.SelectNodes("DSPVCHCRAMT")
                        For Each Node_CRLedger_Name As Xml.XmlNode In selectedNode_CRLedger_Name
                            Try
                                Vch_Credit_Def = Node_CRLedger_Name.InnerText
                                ' Credits are stored as returned, including any sign. Blank credit
                                ' nodes are added as empty strings.
                                Ary_Vch_Credit_Def.Add(Vch_Credit_Def)
                            Catch ex As Exception

                            End Try
                        Next
                        Try
                            ' This list also holds the empty placeholders inserted after each
                            ' credit amount. Those become "-" here, so each credit still has a
                            ' narration entry at the same index.
                            Dim selectedNode_NarExp As Xml.XmlNodeList = node.SelectNodes("VCHLEDNARREXPLOSION")
                            For Each Node_NarExp As Xml.XmlNode In selectedNode_NarExp
                                Try
                                    If Node_NarExp.InnerText <> "" Then
                                        Vch_Narration_Def = Node_NarExp.InnerText
                                    Else
                                        Vch_Narration_Def = "-"
                                    End If

                                    Ary_Vch_Narration_Def.Add(Vch_Narration_Def)
                                Catch ex As Exception

                                End Try
                            Next
                        Catch ex As Exception

                        End Try

                        ' Rows are driven by the count of date nodes. Every list is read at the
                        ' same index i. A list with fewer entries leaves that cell empty, because
                        ' each out-of-range read is caught.
                        For i As Integer = 0 To selectedNode_DateVch_Date.Count - 1
                            ' Rows.Add appends one row, and RowCount - 1 is its index in every
                            ' Cells assignment below.
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = Ary_Voucher_Date.Item(i)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ary_Ledger_Particular_Def.Item(i)

                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = Ary_Vch_Type_Def.Item(i)

                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = Ary_Exp_Vch_No_Def.Item(i)

                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = Ary_Vch_Debit_Def.Item(i)

                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = Ary_Vch_Credit_Def.Item(i)

                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = Ary_Vch_Narration_Def.Item(i)

                            Catch ex As Exception

                            End Try

                            Try
                                ' Narration is written to both cell 6 and cell 10. Cells 7 to 9
                                ' get no value in this loop.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(10).Value = Ary_Vch_Narration_Def.Item(i)

                            Catch ex As Exception

                            End Try


                        Next

                    Next

                Catch ex As Exception
                    ' A parsing failure only ends the progress bar. Processing continues with
                    ' whatever rows the grid already holds, and an empty grid leads to the No
                    ' Records Found sheet.
                    EndProgressBar()
                End Try
                ' GoTo LastLine skips the rest of the sheet building for a ledger with no rows, and
                ' the loop moves on to the next checked ledger.
                If DGV_LedVch_Summary.RowCount = 0 Then
                    EndProgressBar()
                    ' The new sheet is added after the active one and becomes active, so the name
                    ' and text set below go onto it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Try
                        ' Only &amp; and &quot; are turned back into & and a double quote. Numeric
                        ' entities such as &#194; stay in the text passed to REMOVEALPHANUMERIC.
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        ' Spaces become underscores before the 31-character cut, so the length
                        ' that is cut is that of the underscored name.
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            ' Excel sheet names are limited to 31 characters. A shorter name makes
                            ' Substring throw, and the catch keeps the full name.
                            LedgerName1 = LedgerName1.Substring(0, 31)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        ' Excel rejects a sheet name that already exists in the workbook or that
                        ' contains a character it does not allow. Either failure moves control to
                        ' the fallback name in the catch.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    Catch ex As Exception
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            ' The fallback name is at most 20 characters, plus "_", plus the
                            ' current millisecond (0 to 999). That gives at most 24 characters.
                            ' The millisecond suffix makes a clash with an existing sheet name
                            ' less likely.
                            LedgerName1 = LedgerName1.Substring(0, 20)
                        Catch ex2 As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = LedgerName1 + "_" + CStr(Now.Millisecond)
                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        ' If this assignment also fails, no local Try catches it. The exception
                        ' reaches the outer catch, which ends the whole run with a message.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    End Try
                    ' Sheet names are collected in Ary_PaymentAndReceiptShtNames whether or not
                    ' the ledger had records.
                    Ary_PaymentAndReceiptShtNames.Add(LedgerName1)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Assigning plain text to FormulaR1C1 stores it as a constant. This sheet gets
                    ' no header row, and the loop then moves on to the next ledger.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    GoTo LastLine

                End If
                ' The workbook is activated so that the following Add and the ActiveSheet
                ' references act on it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Activate()
                Dim newSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim New_sheetName = GFName

                Try
                    ' If ListOfSheetNames throws, the whole naming block is skipped. The sheet
                    ' keeps the name Excel gave it, and nothing is added to
                    ' Ary_PaymentAndReceiptShtNames.
                    SheetFileName = ListOfSheetNames(New_sheetName)
                    Try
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
                    Catch ex2 As Exception
                        LedgerName1 = Ledger.Replace("&amp;", "&").Replace("&quot;", Chr(34))
                        LedgerName1 = REMOVEALPHANUMERIC(LedgerName1)
                        LedgerName1 = LedgerName1.Replace(" ", "_")
                        Try
                            LedgerName1 = LedgerName1.Substring(0, 20)
                        Catch ex As Exception
                            LedgerName1 = LedgerName1
                        End Try
                        LedgerName1 = LedgerName1 + "_" + CStr(Now.Millisecond)
                        LedgerName1 = RemoveSpecialCharacters(LedgerName1)
                        ' A failure here is caught by the enclosing Try, which also skips adding
                        ' the name to Ary_PaymentAndReceiptShtNames.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = LedgerName1
                    End Try
                    Ary_PaymentAndReceiptShtNames.Add(LedgerName1)
                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                Dim l As Integer = 0
                For l = 0 To DGV_LedVch_Summary.Columns.Count - 1
                    ' Header text comes from each grid column, so grid column l lands in sheet
                    ' column l + 1. Row 1 is filled even for columns that received no values.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, l + 1) = DGV_LedVch_Summary.Columns(l).HeaderText.ToString
                Next

                Dim shtname = Globals.ThisAddIn.Application.ActiveSheet
                shtname.Range("A1").EntireRow.Font.Bold = True

                ' Header text is excluded because row 1 is already filled from the column headers
                ' above.
                DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                ' Select all the rows you want to copy
                DGV_LedVch_Summary.SelectAll()
                ' GetClipboardContent returns tab-separated rows. Pasting at A2 therefore splits
                ' each grid cell into its own Excel column.
                Dim data As String = TryCast(DGV_LedVch_Summary.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' Copy the rows to the clipboard
                Clipboard.SetText(data, TextDataFormat.UnicodeText)

                ' The target ends at row RowCount+1 because row 1 holds the headers. Example: 50
                ' grid rows fill rows 2 to 51.
                shtname.Range("A2:" + ConvertToLetter(DGV_LedVch_Summary.ColumnCount) + CStr(DGV_LedVch_Summary.RowCount + 1)).Select()

                ' Paste without a destination uses the range selected above as its target and the
                ' text just placed on the clipboard.
                shtname.Paste()
                Clipboard.Clear()
                ' After this release, the sheet is reached only through ActiveSheet.
                releaseObject1(shtname)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so row 1
                ' stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' The loop visits sheet columns 1 to the used range's column count. It selects
                ' each column in turn and reads its width through Selection.
                For a = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).entirecolumn.select
                    ' Columns wider than 80 are capped at 80 and wrapped, so long narrations stay
                    ' readable.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        ' Example: a column auto-fitted to 120 is set to 80 and wraps its text. A
                        ' column at 60 is left alone.
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).select
                Next

                ' Both branches strip the CDate wrapper from column A. Only the Else branch also
                ' aligns, styles, filters and sorts the sheet and removes the temporary XML file.
                If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                        :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                        :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                Else
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                    :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                    :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Try
                        HormoniseColName()
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' This call turns on Excel's filter for the data region around A1.
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Try

                        ' Column A and columns D to F are right-aligned, while B, C, G and H are
                        ' left-aligned. Each group is chosen by selecting a cell in row 2 and then
                        ' its EntireColumn.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                        ' The built-in Comma number style goes onto columns E and F. At the paste,
                        ' those columns received the debit and credit values.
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
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        ' Worksheets(LedgerName1) is the sheet renamed in the block above, so this
                        ' sort acts on the new ledger sheet when that renaming succeeded.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Clear()
                        ' The sort runs by date (A) and then by column E, both ascending, over the
                        ' whole sheet with row 1 kept as the header.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                            ' SetRange covers every cell on the sheet. With Header set to xlYes,
                            ' Excel keeps row 1 out of the sort.
                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                            .Header = XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                            .SortMethod = XlSortMethod.xlPinYin
                            .Apply()
                        End With
                    Catch ex As Exception

                    End Try


                    Try
                        ' Removes the fallback file written when the response could not be loaded
                        ' directly.
                        If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                            System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try

                End If
                Try
                    ' Rows with a blank column C are deleted. SpecialCells throws when there are
                    ' no blank cells, and the catch absorbs that.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Try
                    HormoniseColName()
                Catch ex As Exception

                End Try
                ' FreezeHeaderRow has no local catch. A failure in it ends the whole run at the
                ' outer catch.
                FreezeHeaderRow()
                Try
                    Delete_EmptyColumns()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' Each AutoFilter call toggles the filter. Calling it twice clears the earlier
                    ' filter and reapplies it over the data as it stands after the row and column
                    ' deletions.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try


                Try
                    Dim ShtName1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' ShtRowCount is the used-range row count. It equals the last used row when
                    ' the used range starts at row 1. Example: a used range A1:J40 gives sort keys
                    ' A2:A40 and D2:D40.
                    Dim ShtRowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim RangeAdd As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    RangeAdd = RangeAdd.Replace("$", "")
                    ' UsedRange.Address such as $A$1:$J$40 becomes A1:J40, and arrNew(1) is J40. A
                    ' single-cell used range has no colon, so arrNew(1) throws and the sort is
                    ' skipped.
                    Dim arrNew() As String = RangeAdd.Split(":")
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" + arrNew(1).ToString()).Select
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName1).AutoFilter.Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName1).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" + CStr(ShtRowCount)), _
                    SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:= _
                    XlSortDataOption.xlSortNormal)
                    ' This second sort sorts by date (A) and then by column D. It reorders rows
                    ' after the earlier sort, before the OB and CB rows are moved.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName1).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" + CStr(ShtRowCount)), _
                    SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:= _
                    XlSortDataOption.xlSortNormal)

                    ' This sort goes through the sheet's AutoFilter, so it orders the filtered
                    ' range set up by the AutoFilter calls above. With no filter on, AutoFilter is
                    ' Nothing and the catch skips the sort.
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName1).AutoFilter.Sort
                        .Header = XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                        .SortMethod = XlSortMethod.xlPinYin
                        .Apply()
                    End With
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' RowCount is read before the OB and CB rows are moved. The CB destination, the
                ' "CB" label row and the running total all depend on this value.
                Dim RowCount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)

                Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select
                        ' Exact, whole-cell match for "OB" in column C. When no cell matches, Find
                        ' returns Nothing. The Select then throws and the catch leaves the rows
                        ' unmoved.
                        Globals.ThisAddIn.Application.Selection.Find(What:="OB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                                                            LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                                                            SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        ' Selection.Address is an absolute address such as $C$15.
                        ' REMOVENUMERICAadhar's result is used below as the row number in
                        ' Rows(x:x).
                        Dim OB_RowAdd As String = Globals.ThisAddIn.Application.Selection.Address
                        OB_RowAdd = REMOVENUMERICAadhar(OB_RowAdd)
                        ' When the value is "2", the OB row already sits directly under the
                        ' header, and cutting it onto itself is skipped. Any other row is cut and
                        ' inserted at row 2, pushing the data down.
                        If OB_RowAdd = "2" Then

                        Else
                            ' Example: OB found at row 15 is cut and inserted at row 2. The old
                            ' rows 2 to 14 move to rows 3 to 15, and the total row count is
                            ' unchanged.
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(OB_RowAdd + ":" + OB_RowAdd).Select
                            Globals.ThisAddIn.Application.Selection.Cut()
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)
                        End If

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select
                        ' Find starts after the active cell A1 and searches by rows, so the first
                        ' exact CB in column C is taken. If none is found, the Select throws and
                        ' the CB row stays where the sorts left it.
                        Globals.ThisAddIn.Application.Selection.Find(What:="CB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                    SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim CB_RowAdd As String = Globals.ThisAddIn.Application.Selection.Address
                        CB_RowAdd = REMOVENUMERICAadhar(CB_RowAdd)

                        Globals.ThisAddIn.Application.ActiveSheet.Rows(CB_RowAdd + ":" + CB_RowAdd).Select
                        Globals.ThisAddIn.Application.Selection.Cut()

                        ' The cut CB row is inserted above row RowCount+1. Because it leaves its
                        ' old place, it lands on row RowCount. That is why "CB" is written to B at
                        ' RowCount below.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(CStr(RowCount + 1) + ":" + CStr(RowCount + 1)).Select()
                        ' Example: with RowCount 40 and CB at row 3, rows 4 to 40 move up by one
                        ' and CB ends at row 40.
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    ' B2 and B at RowCount are relabelled OB and CB, and columns G and H are
                    ' cleared on both rows, when the OB move above put the OB row at row 2. If
                    ' it did not, these cells belong to ordinary voucher rows and stay.
                    Try
                        If Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value <> "OB" Then Exit Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OB"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        ' RowCount was read before the OB and CB moves. Neither move changes the
                        ' number of rows, so row RowCount is the row the CB move filled.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" + CStr(RowCount)).Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CB"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B" + CStr(RowCount)).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G" + CStr(RowCount)).Select
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H" + CStr(RowCount)).Select
                        Globals.ThisAddIn.Application.Selection.ClearContents()

                    Catch ex As Exception

                    End Try
                    Try

                        ' The running total covers rows 2 to one row above the last used row. Row
                        ' RowCount holds the CB row, so it gets no CumTotal formula.
                        Dim RowCount1 As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
                        RowCount1 = RowCount1 - 1
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
                        ' Inserting at G shifts G and every column to its right one place right.
                        ' The new column takes its format from column F.
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CumTotal"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                        ' After the column insert at G, RC[-2] is debit (E) and RC[-1] is credit
                        ' (F). Row 2 starts the total at debit minus credit. Example: OB debit
                        ' 1000, credit 0 gives 1000.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select
                        ' Each later row adds its own debit and subtracts its credit from the row
                        ' above. Example: 1000 above, then debit 0 and credit 200, gives 800. A
                        ' following debit of 50 gives 850.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=R[-1]C+RC[-2]-RC[-1]"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select
                        ' When the last total row is 3, G3 already holds the only formula needed,
                        ' so AutoFill is not run.
                        If RowCount1 <> 3 Then
                            ' AutoFill copies G3's relative formula downward. G4 becomes
                            ' =G3+E4-F4, G5 becomes =G4+E5-F5, and so on down to row RowCount1.
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G3:G" + CStr(RowCount1)))
                        End If

                        ' Totals are pasted back as values. The column cuts and deletes below
                        ' would otherwise shift the relative references and change the sums.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" + CStr(RowCount1)).Select
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False,
                        Transpose:=False)
                        ' Setting CutCopyMode to 0 ends the copy mode left by the Copy above,
                        ' before the column cuts that follow.
                        Globals.ThisAddIn.Application.CutCopyMode = CType(0, XlCutCopyMode)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.AutoFit

                    Catch ex As Exception

                    End Try

                    Try
                        ' Column letters from here on depend on the layout after the CumTotal
                        ' insert and Delete_EmptyColumns. Adding or removing a grid column shifts
                        ' every letter used below.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:K").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Narration"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").Select
                        Globals.ThisAddIn.Application.Selection.Cut()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    Try
                        ' Cutting H and inserting it before G swaps those two columns back,
                        ' leaving CumTotal at G and Narration at H. The net effect of both moves
                        ' is that the Narration column goes from J to H.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
                        Globals.ThisAddIn.Application.Selection.Cut()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception

                    End Try

                    Try
                        ' LstRow is the used-row count after the OB and CB moves and the column
                        ' changes. Both the row selection and the filter range end at this row.
                        Dim LstRow As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" + CStr(LstRow)).Select
                        ' The filter on column B keeps visible only the rows reading Opening
                        ' Balance or Closing balance. Excel filter criteria ignore case. Deleting
                        ' the selected rows 2 to LstRow then removes only the visible rows.
                        ' ShowAllData brings back the rest.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$J$" + CStr(LstRow)).AutoFilter(Field:=2, Criteria1:="=Opening Balance", Operator:=XlAutoFilterOperator.xlOr, Criteria2:="=Closing balance")
                        ' The selection is rows 2 to LstRow, made before the filter was applied.
                        ' Row 1 lies outside it, so the header survives the delete.
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

' Reached by each GoTo that skips a ledger and by normal flow, so the progress bar is closed
' for every ledger.
LastLine:
                EndProgressBar()
            Next

#Region "Final Formating"

            ' Final formatting acts only on the active sheet, which is the last ledger sheet
            ' built.
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Try
                EmpRow()
            Catch ex As Exception

            End Try
            ' The active sheet here is whichever sheet the last ledger left active, which can be
            ' its No Records Found sheet. These final steps act on that sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

#End Region
        Catch ex As Exception
            ' This catch is reached by any exception not caught inside the loop, such as a failed
            ' fallback sheet rename or a failure in FreezeHeaderRow. The remaining ledgers are
            ' skipped, and the exception's message is shown.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This call also runs after a successful loop. On return, DisplayAlerts is still False.
        ' ScreenUpdating is True only if the no-response catch or nothing else turned it on.
        EndProgressBar()
    End Sub

#End Region

#End Region

#Region "RECEIPT"

#End Region

End Class
