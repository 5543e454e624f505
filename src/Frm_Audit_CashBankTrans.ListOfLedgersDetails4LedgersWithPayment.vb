' Fetches the Tally "Ledger Vouchers" report for each checked ledger, keeps only payment vouchers,
' and writes them to a new formatted Excel worksheet. For each ledger the name is escaped into
' XML, sent in a request over an April-to-March range, and the response text is repaired, cleaned
' and parsed. Parsed values go into parallel per-field lists and then into DGV_LedVch_Summary as
' one row per voucher. After the loop the grid is copied to a worksheet through the clipboard,
' then the sheet is sorted, trimmed and formatted. Form-level fields such as Ledger, RequestXML,
' Validation, NoRecord_All and SheetFileName carry state between the steps and the helper methods.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports WINCER_PF.XL_PF
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Text
Imports VB = Microsoft.VisualBasic


Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass with no parameters or return value, driven by form
    ''' controls and fields. The grid is the only carrier of results between the per-ledger loop and
    ''' the sheet-building part. Rows for every ledger pile up in the grid and end on one sheet.
    ''' Ledgers whose XML cannot be parsed or turned into rows are added to NoRecord_All instead of
    ''' stopping the run.
    ''' </summary>
    Private Sub ListOfLedgersDetails4LedgersWithPayment()
        ' Screen redraw and Excel prompts are turned off before sheets are added and deleted
        ' below. This keeps the deletions from asking for confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' Every ledger in the list is checked first, so the loop below covers all of them. If
            ' SelectAll fails, the run goes on with whatever is already checked.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try

        ' Rows left from an earlier run are cleared, because the sheet is built from the grid's
        ' whole content.
        DGV_LedVch_Summary.Rows.Clear()
        DGV_LedVch_Summary.DataSource = Nothing

        StartProgressBar1()

        Dim strXMLResponse As String = Nothing
        RequestXML = Nothing
        ' Each checked ledger gets its own request, parse and grid rows. Ledger is a form field,
        ' not a local, so the escaped name stays visible to the helper methods called inside the
        ' loop.
        For Each _item In Chk_ListOfLedgers.CheckedItems
            Ledger = _item.ToString 'for each checked list add to request XML
            'ADDED 16052024
            If Ledger.Contains("&") Then
                Try
                    ' The ampersand is escaped before the angle brackets, otherwise the &lt; and
                    ' &gt; made below would become &amp;lt; and &amp;gt;. Example: A&B<1> becomes
                    ' A&amp;B<1> here and A&amp;B&lt;1&gt; after the next line.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            If Ledger.Contains(Chr(34)) Then
                Try
                    ' Double quotes are dropped rather than escaped, so the name sent differs from
                    ' the list entry when it contains one.
                    Ledger = Ledger.Replace(Chr(34), "")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("Â") Then
                Try
                    ' Each circumflex letter checked in this run of blocks, upper case then lower
                    ' case, is swapped for its decimal character reference, for example ê becomes
                    ' &#234;. The Contains tests only guard each Replace; a name can hold several
                    ' of these letters and all are swapped.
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

            ' SelectedLedgerName receives the escaped form, including any character references
            ' added above.
            SelectedLedgerName = Ledger
            Try
                ' Builds an Export request of type Data for the "Ledger Vouchers" report in XML
                ' for this ledger. Inline TDL modifies the report to turn voucher-number explosion
                ' on and the other two explosion flags off. The period runs from 1 April of year
                ' gReMinVal to 31 March of year gReMaxVal, so a minimum of N and a maximum of N+1
                ' cover one April-to-March year. Both options build the same text.
                If Rb_TallyGateway.Checked = True Then
                    'Ledger Vouchers
                    RequestXML =
                    "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD><ADD> SET: SVFROMDATE :" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</ADD><ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    'Ledger Vouchers
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD><ADD> SET: SVFROMDATE :" & Chr(34) & "01/04/" & gReMinVal & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31/03/" & gReMaxVal & Chr(34) & "</ADD><ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                strXMLResponse = Nothing
                ' Response_TallyRequest takes no arguments and is called right after RequestXML
                ' and Ledger are set for this ledger.
                strXMLResponse = Response_TallyRequest()
                ' The ElseIf chain tests the escaped name for the references added above, in a
                ' fixed order, and only the first match applies. That letter then replaces every
                ' "?" and every U+FFFD character in the whole response, not only in the name.
                ' Example: Crêpe is sent as Cr&#234;pe, and a response holding Cr?pe becomes
                ' Crêpe; any other "?" in the response also becomes ê.
                If Ledger.Contains("&#194;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Â")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#264;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#202;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ê")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#284;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#292;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#206;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Î")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#308;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#212;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ô")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#348;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#219;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Û")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#372;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#374;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7824;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "Ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "Ẑ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#226;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "â")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "â")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#265;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ĉ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ĉ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#234;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ê")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ê")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#285;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ĝ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ĝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#293;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ĥ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ĥ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#238;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "î")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "î")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#309;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ĵ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ĵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#244;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ô")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ô")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#349;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ŝ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ŝ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#251;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "û")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "û")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#373;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ŵ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ŵ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#375;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ŷ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ŷ")
                    Catch ex As Exception
                    End Try
                ElseIf Ledger.Contains("&#7825;") Then
                    Try
                        strXMLResponse = strXMLResponse.Replace("?", "ẑ")
                    Catch ex As Exception
                    End Try
                    Try
                        strXMLResponse = strXMLResponse.Replace("�", "ẑ")
                    Catch ex As Exception
                    End Try
                Else
                    ' When the name holds none of those letters, every "?" is simply deleted from
                    ' the response.
                    strXMLResponse = strXMLResponse.Replace("?", "")
                End If

                ' An empty ENVELOPE means no data came back for this ledger. Validation is set to
                ' "Yes" and the loop moves on, so no sheet work or rows happen for it.
                If strXMLResponse.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                End If

                ' Validation "No" records that data came back; the same field is tested again
                ' after the sheet is built.
                Validation = "No"
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch exx As Exception
                ' A failure anywhere in the request block, such as a Nothing response reaching
                ' Replace, shows this message. Execution then carries on with the rest of this
                ' ledger's steps rather than skipping to the next ledger.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                System.Windows.Forms.MessageBox.Show("No response received from Tally",
                "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                EndProgressBar()
            End Try

            Try
                ' HttpReplace runs again outside the request's Try, so it also runs after the
                ' Catch above has handled a failed request.
                HttpReplace()
            Catch ex As Exception
            End Try

            Dim strData As String = Nothing
            strData = RTxt_XML.Text  'XML extract of the loaded file
            ' Only the Tally response is carried forward; the text-box value read on the line
            ' above is replaced.
            strData = strXMLResponse
            Clipboard.SetText(strData)
            ' Worksheets.Add with a Before argument inserts the new sheet ahead of the active one
            ' and makes it active. The delete further down relies on that.
            Dim wsh As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try
                'removes newline from file
                Try
                    ' CR and LF each become a space, so the whole response is one line before the
                    ' tag edits below look for their patterns.
                    strData = strData.Replace(vbCr, " ")
                Catch ex As Exception
                End Try
                Try
                    strData = strData.Replace(vbLf, " ")
                Catch ex As Exception
                End Try

                '<DSPVCHDATE></DSPVCHDATE>
                'Logic to append an "empty repeat node/tag <VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>" in XML file extracted.
                'This ensures an additional empty column is "detected" by PQ in this specific nature of XML file:
                If strData.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ' Empty date pairs are removed outright, so they add no DSPVCHDATE node to the
                    ' date list.
                    strData = strData.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                Else
                End If

                'Add an empty column in the XML to render a blank entry so PQ detects an empty column:
                'NOTE### For single Ledger transactions, XML built: <DSPVCHCRAMT></DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                '       For more than one ledger, XML built: <DSPVCHCRAMT></DSPVCHCRAMT>      <LEDNARREXPLOSION></LEDNARREXPLOSION>
                If strData.Contains("</DSPVCHCRAMT>") Then
                    ' An empty VCHLEDNARREXPLOSION pair is inserted after every closing
                    ' credit-amount tag, giving each voucher that node even when the response has
                    ' none.
                    strData = strData.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                Else
                End If

                ' Undoes the insertion where the response already had a VCHLEDNARREXPLOSION
                ' exactly six spaces after the credit amount. Example: </DSPVCHCRAMT>
                ' <VCHLEDNARREXPLOSION>x becomes, after the line above, the same text with an
                ' empty pair in between, and this step restores the original.
                If strData.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    strData = strData.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                Else
                End If

            Catch ex As Exception

            End Try

            ' The Catch around the edits ends any failed step, and the text as it stood at that
            ' point moves on to the next steps.
            strXMLResponse = strData
            'removes quotes from file
            Try
                ' Every double quote is stripped from the response text, and leading and trailing
                ' whitespace is trimmed.
                strXMLResponse = strXMLResponse.Replace(Chr(34), "").Trim
            Catch ex As Exception
            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try


            Try
                'remove blank sheet created at first
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The active sheet here is the blank one added above. With alerts off, Excel
                ' deletes it without asking.
                Globals.ThisAddIn.Application.ActiveSheet.delete() 'remove blank sheet created at first
            Catch ex As Exception
            End Try
            EndProgressBar()
            ' Ledger still holds its escaped form here, so a name with & is shown with &amp; in
            ' the message.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In VB a string compared with Nothing equals both Nothing and "", so an empty
            ' response after trimming also takes this branch.
            If strXMLResponse = Nothing Then
                'no response 
                EndProgressBar()

            Else
                'remove extra carriage returns
                Try
                    Dim test = strXMLResponse
                    ' "&#13;&#10;" is listed first, so the pair is removed as one match instead of
                    ' as two single entities.
                    Dim pat = "&#13;&#10;|&#10;|&#13;|&quot;"

                    ' Instantiate the regular expression object.
                    Dim r As New System.Text.RegularExpressions.Regex(pat, RegexOptions.Compiled)

                    'Replace carriage return, linefeed and quotes with blank
                    Dim Res As String = r.Replace(test, "")
                    strXMLResponse = Res
                Catch ex As Exception
                End Try
            End If

            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before parsing.
                strXMLResponse = strXMLResponse.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xDocData As New XmlDocument  'Parse XMLresponse from Tally
                ' With no resolver, the parser does not fetch external resources that the response
                ' might reference.
                xDocData.XmlResolver = Nothing

                Try
                    ' If the text does not parse, GetNewXMLFile is given the text and the document
                    ' is loaded from test_Db.XML in the WINCER\T_CAAT folder instead. If that load
                    ' also fails, the outer Catch records this ledger in NoRecord_All.
                    xDocData.Load(New StringReader(strXMLResponse))
                Catch ex As Exception
                    GetNewXMLFile(strXMLResponse) 'Case replace characters "&X; with blank in Space for special characters"
                    xDocData.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    strXMLResponse = strXMLResponse.Replace("&amp:", "&")
                Catch ex As Exception
                End Try

                ' The absolute path "/ENVELOPE" gives the root element when it is named ENVELOPE,
                ' and gives nothing otherwise, in which case no rows are added.
                Dim xNode As XmlNodeList = xDocData.DocumentElement.SelectNodes("/ENVELOPE")

                Dim dates As String = Nothing
                ' These lists are built fresh for each ledger and are read by the same index. Item
                ' k of each list is meant to be the k-th voucher's date, account, type, number,
                ' debit and credit.
                Dim ColDate_All As New ArrayList
                Dim ledacc1 As String = Nothing
                Dim ColLedgerAc_All As New ArrayList
                Dim [type] As String = Nothing
                Dim ColVType_All As New ArrayList
                Dim vchno As String = Nothing
                Dim ColVchNo_All As New ArrayList
                Dim Dramount As String = Nothing
                Dim ColAmtDr_All As New ArrayList
                Dim Cramount As String = Nothing
                Dim ColAmtCr_All As New ArrayList

                For Each xNodeResponse As XmlNode In xNode
                    Dim i As Integer = 0 'not required
                    Dim xList1 As XmlNodeList = xNodeResponse.SelectNodes("DSPVCHDATE")
                    For Each xND1 As XmlNode In xList1
                        Try
                            dates = xND1.InnerText
                            ' The date text is wrapped as CDate('...'), for example X becomes
                            ' CDate('X'). The wrapper is stripped again from column A once the
                            ' sheet is built.
                            dates = "" & "CDate" & "('" & dates & "')"
                            ColDate_All.Add(dates)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xList2 As XmlNodeList = xNodeResponse.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each xND2 As XmlNode In xList2
                        Try
                            ledacc1 = xND2.InnerText
                            ColLedgerAc_All.Add(ledacc1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xList3 As XmlNodeList = xNodeResponse.SelectNodes("DSPVCHTYPE")
                    For Each xND3 As XmlNode In xList3
                        Try
                            ' An empty type becomes "-", so every DSPVCHTYPE node adds exactly one
                            ' entry, and this list stays in step with the dates.
                            If xND3.InnerText <> "" Then
                                [type] = xND3.InnerText
                            Else
                                [type] = "-"
                            End If

                            ColVType_All.Add([type])
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xList4 As XmlNodeList = xNodeResponse.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each xND4 As XmlNode In xList4
                        Try
                            If xND4.InnerText <> "" Then
                                vchno = xND4.InnerText
                                ' The voucher-number text loses its first six characters, is
                                ' trimmed, and loses its last character. Example: ABCDEF 42X gives
                                ' " 42X", then "42X", then "42". Text shorter than six characters
                                ' makes Remove throw, and the Catch then adds nothing for that
                                ' node.
                                vchno = vchno.Remove(0, 6)
                                vchno = vchno.Trim.Remove(vchno.Trim.Length - 1) 'Added 050824
                            Else
                                vchno = "-"
                            End If

                            ColVchNo_All.Add(vchno)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xList5 As XmlNodeList = xNodeResponse.SelectNodes("DSPVCHDRAMT")
                    For Each xND5 As XmlNode In xList5
                        Try
                            Dramount = xND5.InnerText
                            ' Every minus sign is removed from the debit text, so -1500.00 is
                            ' stored as 1500.00; credit amounts are kept as received.
                            Dramount = Dramount.Replace("-", "")
                            ColAmtDr_All.Add(Dramount)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim xList6 As XmlNodeList = xNodeResponse.SelectNodes("DSPVCHCRAMT")
                    For Each xND6 As XmlNode In xList6
                        Try
                            Cramount = xND6.InnerText
                            ColAmtCr_All.Add(Cramount)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The row count follows the number of date nodes. The type lookup on the next
                    ' line is outside any Try, so a shorter type list throws here and the outer
                    ' Catch records the ledger in NoRecord_All, keeping the rows already added.
                    For colm = 0 To xList1.Count - 1
                        Dim filterType As String = ColVType_All(colm).ToString
                        ' The comparison is exact and case-sensitive; only vouchers typed "Pymt"
                        ' reach the grid, and all other types are dropped.
                        If filterType = "Pymt" Then
                            DGV_LedVch_Summary.Rows.Add()
                            Try
                                ' Each cell has its own Try, so a list too short for this index
                                ' leaves that one cell blank while the row is still kept.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(0).Value = ColDate_All(colm)
                            Catch ex As Exception
                            End Try
                            Try
                                ' Only "&amp;" is turned back into "&". Numeric character
                                ' references added earlier stay in the cell as written.
                                Ledger = Ledger.Replace("&amp;", "&")
                                ' Column B gets the name of the ledger being processed for every
                                ' row, not the account read from the voucher, which goes into
                                ' column C.
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(2).Value = ColLedgerAc_All(colm)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(3).Value = ColVType_All(colm)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(4).Value = ColVchNo_All(colm)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(5).Value = ColAmtDr_All(colm)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary.Rows(DGV_LedVch_Summary.RowCount - 1).Cells(6).Value = ColAmtCr_All(colm)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next

            Catch ex As Exception
                ' Reached when parsing or row building fails for this ledger. The ledger is listed
                ' in NoRecord_All and the loop goes on to the next one.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try

        Next

        ' No grid rows covers both every ledger being skipped and no payment vouchers being found;
        ' a placeholder sheet is made instead of a data sheet.
        If DGV_LedVch_Summary.RowCount = 0 Then
            EndProgressBar()
            Dim wsh As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim strName As String = GFName
            Try
                ' The sheet is named "Vch_" followed by ListOfSheetNames(GFName). If Excel rejects
                ' the name, for example a duplicate or one over 31 characters, the sheet keeps its
                ' default name.
                SheetFileName = ListOfSheetNames(strName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Else
            ' Validation is reset to "No" before the data sheet is built.
            Validation = "No"
            Dim wsh As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim strName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(strName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try
            'Copy Data to ACTIVESHEET
            Dim q As Integer = 0
            For q = 0 To DGV_LedVch_Summary.Columns.Count - 1
                ' Headers come from the grid's column header texts and go in row 1. Excel columns
                ' start at 1, hence q + 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, q + 1) = DGV_LedVch_Summary.Columns(q).HeaderText.ToString
            Next

            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1").EntireRow.Font.Bold = True
            End With

            ' Header text is left out of the copy because row 1 was already written from the
            ' column headers.
            DGV_LedVch_Summary.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary.SelectAll()
            Dim dataObj As DataObject =
            DGV_LedVch_Summary.GetClipboardContent()
            ' The grid's Unicode text is tab-separated, so the paste below splits it into columns.
            Dim s As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(s, TextDataFormat.UnicodeText)

            With Globals.ThisAddIn.Application.ActiveSheet
                ' The target starts at A2 and ends at the letter ConvertToLetter gives for the
                ' column count, in row RowCount + 1. Example: 7 columns and 25 rows give A2 to
                ' that column in row 26.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary.ColumnCount) &
                       DGV_LedVch_Summary.RowCount + 1).Select()
                .Paste()
            End With
            Clipboard.Clear()

            releaseObject1(wsh)
            With Globals.ThisAddIn.Application.ActiveSheet
                .Tab.ColorIndex = 33
                .columns.autofit()
                .UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With
            ' Selecting row 2 before turning FreezePanes on fixes the header row in view.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Each used column is checked after autofit. Any wider than 80 is capped at 80 and
            ' wrapped, so a 120-wide column ends at 80 with wrapped text.
            For ii = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ii + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ii + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ii + 1).select
            Next

            '------------------------------------------------------------------------------------- ORDERBY BEGINS HERE-- Added 08022021 --------------'
            ' Freeze Header Rows
            FreezeHeaderRow()
            ' When this holds, the sheet keeps its current layout and none of the date, sort or
            ' column steps below run.
            If DGV_LedVch_Summary.RowCount = 0 Or Validation = "Yes" Then
                Exit Sub
            End If

            Globals.ThisAddIn.Application.DisplayAlerts = False
            'Remove PREFIX TO DATE
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' This replacement and the next one remove the CDate(' prefix and the ') suffix
            ' anywhere inside column A cells, leaving only the date text that Tally sent. Example:
            ' CDate('X') becomes X.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                                                             LookAt:=Excel.XlLookAt.xlPart,
                                                              SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                              MatchCase:=False,
                                                              SearchFormat:=False,
                                                              ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                                                LookAt:=Excel.XlLookAt.xlPart,
                                                 SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                 MatchCase:=False,
                                                 SearchFormat:=False,
                                                 ReplaceFormat:=False)
            Try
                'add field names based on L1 header entries
                HormoniseColName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            'Formats Date and Amount value fields in the spreadsheet
            Try 'DATE FIELD: 
                ' Column order follows the grid cells: A date, B ledger, C account, D voucher
                ' type, E voucher number, F debit, G credit.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try

            'Added 07022021
            Try 'To Narration field: <LEDNARREXPLOSION>
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Catch ex As Exception
            End Try
            'Added EndOf 07022021

            Try 'AMOUNT FIELD: 
                ' Voucher number and both amounts are right-aligned; only the two amount columns
                ' get the Comma style below.
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch exx As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try


            'Remove EMPTY ROW HERE::
            Try
                ' Rows whose column D cell is blank within the used range are deleted. Excel
                ' raises an error when there are no blank cells, and the Catch leaves the sheet
                ' unchanged.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The Sort object comes from the sheet named in LedgerName1, but the keys and
                ' range use Application.Range, which refers to the active sheet. If no sheet has
                ' that name, the Catch skips sorting.
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(LedgerName1).Sort
                    .SortFields.Clear
                    ' Rows are ordered by date, then voucher type, then voucher number, all
                    ' ascending.
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                               Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                               Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("E2:E1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues,
                               Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                    ' The whole sheet is the sort range, with row 1 treated as the header so it
                    ' stays on top.
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
            End Try

            'Removes Parent and Group/Primary Group from the sheet 
            Try
                ' AddingParentAndPrimaryGroup runs only when at least one of the two boxes is
                ' ticked. ActShtName is set to the active sheet's name just before the call.
                If (Chk_Parent.Checked = True) Or (Chk_PrimaryGroup.Checked = True) Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ActShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    AddingParentAndPrimaryGroup()
                End If
            Catch ex As Exception
            End Try

            'Added Code here 26022021 
            If Chk_PrimaryGroup.Checked = False Then
                Try
                    'REMOVES COL FOR Primary Group
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    ' Searches row 1 for an exact, case-insensitive header match. If the header is
                    ' missing, Find returns Nothing, Select throws, and the Catch skips this
                    ' removal.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole _
                    , SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
                    , SearchFormat:=False).Select()
                    ' The found cell's address, passed through REMOVEALPHA, is used as both ends
                    ' of a Columns range, so one column is deleted.
                    Dim strAddress1Delrow2 As String = Globals.ThisAddIn.Application.Selection.Address
                    strAddress1Delrow2 = REMOVEALPHA(strAddress1Delrow2)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress1Delrow2 & ":" & strAddress1Delrow2 & "").delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                ' A separate search is needed because whole-cell matching does not treat
                ' CorrLN_PrimaryGroup as a match for LN_PrimaryGroup. Row 1 is searched again
                ' because the deletion above shifted columns left.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole _
                    , SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
                    , SearchFormat:=False).Select()
                    Dim strAddress2Delrow2 As String = Globals.ThisAddIn.Application.Selection.Address
                    strAddress2Delrow2 = REMOVEALPHA(strAddress2Delrow2)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(strAddress2Delrow2 & ":" & strAddress2Delrow2 & "").delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If

            'Added Code here 26022021 
            If Chk_Parent.Checked = False Then
                Try
                    'Remove Parent
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    ' The Parent columns are removed in the same two steps as the PrimaryGroup
                    ' ones, CorrLN_Parent first and then LN_Parent.
                    Globals.ThisAddIn.Application.Selection.Find(What:="CorrLN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole _
                    , SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
                    , SearchFormat:=False).Select()
                    Dim strAdd11Delrow2 As String = Globals.ThisAddIn.Application.Selection.Address
                    strAdd11Delrow2 = REMOVEALPHA(strAdd11Delrow2)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(strAdd11Delrow2 & ":" & strAdd11Delrow2 & "").delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                    Globals.ThisAddIn.Application.Selection.Find(What:="LN_Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole _
                    , SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False _
                    , SearchFormat:=False).Select()
                    Dim strAdd12Delrow2 As String = Globals.ThisAddIn.Application.Selection.Address
                    strAdd12Delrow2 = REMOVEALPHA(strAdd12Delrow2)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(strAdd12Delrow2 & ":" & strAdd12Delrow2 & "").delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' AutoFilter is turned on for the region around A1, which includes the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            'Delete XML Files
            Try
                ' Deletes test_Db.XML, the file the parse fallback loads from. This happens only
                ' on this branch, where the grid had rows.
                Dim strhold As String = pfFolderPath & "\WINCER\T_CAAT\test_Db.XML"
                If System.IO.File.Exists(strhold) Then
                    System.IO.File.Delete(strhold)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
