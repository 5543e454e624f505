' Pulls, for every ledger checked in Chk_ListOfLedgers, the Contra vouchers of a period from an
' accounting server that answers XML collection requests. It turns each voucher's ledger entries
' into grid rows and pastes the grid onto a new Excel worksheet. The one method runs in stages: it
' escapes the ledger name into a request, gets the reply through Response_TallyRequest, puts back
' accented letters the reply lost, parses the voucher XML and fills DGV_DisplayExt. After the
' ledger loop it can add each row's parent and primary group over ODBC, strips the amount cells
' down to digits and dots, and then writes either a "No Records Found" sheet or the formatted
' grid. Data passes through form fields such as Ledger, RequestXML and the grid itself, so the
' request has to be set before the reply is fetched, and the grid has to be complete before the
' lookup and the export.
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.Odbc
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.Text.RegularExpressions

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its inputs are the form's controls and fields (the
    ''' checked ledgers, the option buttons, gReMinVal, gReMaxVal, GFName and pfFolderPath), and its
    ''' output is the grid and a new worksheet. Nearly every step sits in its own Try with an empty
    ''' Catch, so a failing step is passed over and the run goes on. The outermost Catch swallows
    ''' whatever is left and falls through to the last EndProgressBar.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithContraTrans()
        ' Turning off ScreenUpdating spares Excel a redraw for each of the many Select calls
        ' further down. Turning off DisplayAlerts keeps Excel from stopping on prompts while the
        ' new sheet is built and changed.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' SelectAll runs before the loop reads CheckedItems, so whatever it does to the list's
            ' checks decides which ledgers are requested. If it throws, the checks stay as the
            ' user left them.
            SelectAll(Chk_ListOfLedgers)
        Catch ex As Exception

        End Try
        ' Old rows are removed before the run. DataSource is set to Nothing because Rows.Add
        ' throws on a data-bound DataGridView, and every row below is added by hand.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing
        Try

            ' StartProgressBar1 is called once, before the loop, while EndProgressBar is called
            ' after each ledger's reply and again on the exit paths.
            StartProgressBar1()
            Dim jsonString As String = Nothing
            ' RequestXML is cleared once, before the loop, and is assigned only when one of the
            ' two option buttons is checked. With neither checked, it stays Nothing for every
            ' ledger.
            RequestXML = Nothing
            ' Each checked item is handled in full (request, reply and rows) before the next one
            ' starts. Grid rows therefore follow the order of the checked list, and within a
            ' ledger the order of vouchers in its reply.
            For Each lsLedger In Chk_ListOfLedgers.CheckedItems
                Ledger = lsLedger.ToString
                ' Tr_Led keeps the name as listed, while Ledger is rewritten below into the
                ' escaped form used in the request.
                Tr_Led = Ledger
                ' Each check below runs in turn, so every listed character found is rewritten. "&"
                ' must become "&amp;" because the name is placed as text inside CHILDOF, and a
                ' bare "&" makes the request XML malformed. Accented letters become numeric
                ' references, e.g. "Â" becomes "&#194;".
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' This runs after the "&" step so that the "&" inside "&lt;" and "&gt;" is not
                ' turned into "&amp;lt;". For example, "A<B" becomes "A&lt;B".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        ' Double quotes are escaped, not removed, so the name inside CHILDOF's
                        ' literal quotes still matches its ledger.
                        Ledger = Ledger.Replace("""", "&quot;")
                    Catch ex As Exception

                    End Try
                End If
                ' These letter checks also run after the "&" step, for the same reason: each adds
                ' a reference beginning with "&", which must not be escaped again. Capitals are
                ' handled first, then small letters. Their order does not matter, since no
                ' replacement adds a letter that another check looks for.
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
                ' The Else belongs to this last check alone. It runs whenever the name has no
                ' small "ẑ", whatever the earlier checks did, and leaves Ledger unchanged.
                If Ledger.Contains("ẑ") Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger

                End If
                Try
                    ' The request is left in the RequestXML field rather than passed to
                    ' Response_TallyRequest, which takes no arguments, so this field has to be set
                    ' before that call.
                    If Rb_TallyGateway.Checked = True Then
                        ' The request asks for a Collection export named "Vouchers of Party" of
                        ' type VOUCHERS:LEDGER, limited by CHILDOF to the escaped ledger name in
                        ' literal quotes, with EXPLODEFLAG on and the reply in XML. The period
                        ' runs from "01/04/" plus gReMinVal to "31/03/" plus gReMaxVal, each also
                        ' wrapped in quotes. FETCH lists the voucher fields to return, such as
                        ' DATE, PARTYNAME, ALLLEDGERENTRIES.LIST, NARRATION and ENTEREDBY.
                        RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Collection</TYPE>" & "<ID>Vouchers of Party</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" & "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & "<TYPE>VOUCHERS:LEDGER</TYPE>" & "<CHILDOF>""" & Ledger & """</CHILDOF>" & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & "</COLLECTION>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' This branch builds the same request text, character for character, as
                        ' the one above. Here the two option buttons differ only in which one must
                        ' be checked.
                        RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Collection</TYPE>" & "<ID>Vouchers of Party</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" & "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & "<TYPE>VOUCHERS:LEDGER</TYPE>" & "<CHILDOF>""" & Ledger & """</CHILDOF>" & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & "</COLLECTION>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                    End If
                    jsonString = Nothing
                    ' The reply is kept as a string. If it is Nothing, the Replace calls below
                    ' throw inside their Try blocks, and the Nothing value reaches the empty-reply
                    ' check further down unchanged.
                    jsonString = Response_TallyRequest()
                    Try
                        ' The reply's "?" marks and U+FFFD characters are replaced with the
                        ' accented letter found in the name. The chain tests the escaped Ledger
                        ' for each reference in the same order as the escaping above and stops at
                        ' the first hit. A name with two different listed letters therefore
                        ' restores only the first one's letter.
                        If Ledger.Contains("&#194;") Then
                            Try
                                ' The whole reply is changed, not just the ledger name: every "?"
                                ' anywhere, including in narrations or other names, becomes the
                                ' letter. For example, with "&#244;" in Ledger, a reply text
                                ' "C?te" becomes "Côte", and "What?" becomes "Whatô".
                                jsonString = jsonString.Replace("?", "Â")
                            Catch ex As Exception

                            End Try
                            Try
                                ' ChrW(65533) is U+FFFD, the Unicode replacement character, which
                                ' a decoder puts where it could not read a byte. It gets the same
                                ' letter as "?".
                                jsonString = jsonString.Replace(ChrW(65533), "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ê")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Î")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ô")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Û")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                jsonString = jsonString.Replace("?", "Ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                jsonString = jsonString.Replace("?", "â")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ĉ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ê")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ĝ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ĥ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                jsonString = jsonString.Replace("?", "î")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ĵ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ô")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ŝ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                jsonString = jsonString.Replace("?", "û")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ŵ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ŷ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                jsonString = jsonString.Replace("?", "ẑ")
                            Catch ex As Exception

                            End Try
                            Try
                                jsonString = jsonString.Replace(ChrW(65533), "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' With no listed letter in the name, each "?" in the reply is deleted
                            ' and U+FFFD characters stay as they are, so "C?te" becomes "Cte".
                            jsonString = jsonString.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' HttpReplace takes no arguments and returns nothing used here. It is
                        ' called inside this Try and once more after it, both times with failures
                        ' ignored.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Only a failure that escapes the steps above lands here, such as one thrown
                    ' by Response_TallyRequest. The message is shown and the whole method ends at
                    ' once, so rows from ledgers already handled stay in the grid but are never
                    ' written to a sheet.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' EndProgressBar runs once per ledger here, before that ledger's status text is
                ' shown.
                EndProgressBar()
                ' The name shown is the rewritten one, e.g. "&amp;" rather than "&".
                PRISAREX_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' For a String, = Nothing is also true for "". An empty response for any one
                ' ledger skips that ledger, and the run goes on with the next one.
                If jsonString = Nothing Then
                    EndProgressBar()
                    Continue For
                Else
                    Try
                        Dim s As String

                        s = jsonString
                        ' "&#13;&#10;" is listed first so a CR LF pair is removed as one match.
                        ' Line breaks are removed, not turned into spaces, so words on either side
                        ' of a break in a narration are joined. Encoded quotes are dropped as
                        ' well.
                        Dim entityRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                        Dim newFormattedString = entityRegex.Replace(s, String.Empty)
                        jsonString = newFormattedString

                    Catch ex As Exception

                    End Try
                    Try
                        ' ChrW(5) is a control character that XML 1.0 does not allow, so
                        ' XmlDocument.Load would reject a reply that still held one. It is turned
                        ' into a space rather than removed, so the text on both sides stays apart.
                        jsonString = jsonString.Replace(ChrW(5), " ")
                    Catch ex As Exception

                    End Try
                    Try
                        Dim xmldoc As XmlDocument = New XmlDocument
                        Try
                            ' The reply is first parsed straight from the string. If that fails,
                            ' GetNewXMLFile is handed the same text and the document is loaded
                            ' from test_Db.XML under pfFolderPath instead. If that second load
                            ' fails too, the outer Catch drops this ledger's vouchers and the loop
                            ' goes on to the next ledger.
                            xmldoc.Load(New StringReader(jsonString))
                        Catch ex As Exception
                            GetNewXMLFile(jsonString)
                            xmldoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                        End Try
                        ' Only VOUCHER elements at exactly this absolute path are read. A reply
                        ' with another root or nesting yields an empty list and no rows for the
                        ' ledger.
                        Dim voucherNodes As XmlNodeList = xmldoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                        For Each nod As XmlNode In voucherNodes
                            ' These defaults are reset for each voucher, so a value read for one
                            ' voucher does not carry into the next.
                            Dim Ledger_DateVal As String = ""
                            Dim Ledger_VchType As String = ""
                            Dim Ledger_VchNo As String = ""
                            Dim Ledger_VchNoExt As String = Nothing
                            Dim Ledger_Optional As String = "NO"
                            Try
                                ' DATE and VOUCHERTYPENAME are read before the type test, inside
                                ' one Try. A missing element throws here and skips the rest of the
                                ' block, so a voucher with DATE but without VOUCHERTYPENAME is not
                                ' stopped by the Contra test and still gets rows, with an empty
                                ' type.
                                Ledger_DateVal = nod.SelectSingleNode("DATE").InnerText
                                Ledger_VchType = nod.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                Try
                                    ' The test is exact and case-sensitive. Only a type of
                                    ' "Contra" goes on; any other voucher, such as "contra" or
                                    ' "Payment", moves to the next voucher through Continue For.
                                    If Ledger_VchType = "Contra" Then
                                    Else
                                        Continue For
                                    End If
                                Catch ex As Exception

                                End Try

                                Ledger_VchNo = nod.SelectSingleNode("VOUCHERNUMBER").InnerText
                                ' ISOPTIONAL is compared without regard to case, so "Yes" or "YES"
                                ' marks the number; for example, "12" becomes "(Optional) 12". A
                                ' voucher without ISOPTIONAL throws here, after the number was
                                ' read, and keeps its plain number.
                                Ledger_Optional = nod.SelectSingleNode("ISOPTIONAL").InnerText
                                If LCase(Ledger_Optional) = LCase("Yes") Then
                                    Ledger_VchNo = "(Optional) " & Ledger_VchNo
                                End If

                            Catch ex As Exception

                            End Try
                            Try
                                ' DATE is read as eight characters: positions 1–4 are the year,
                                ' 5–6 the month and 7–8 the day. Ledger_DateVal starts as "", not
                                ' Nothing, so this test passes for every voucher and the date step
                                ' always runs.
                                If Not IsNothing(Ledger_DateVal) Or Ledger_DateVal <> "" Then
                                    ' CDate only checks that the day/month/year text parses as a
                                    ' date. Its result is replaced on the next line by the day,
                                    ' the month name from getMonthName and the year, joined with
                                    ' spaces.
                                    Ledger_VchNoExt = CStr(CDate(Ledger_DateVal.Substring(6, 2) & "/" & Ledger_DateVal.Substring(4, 2) & "/" & Ledger_DateVal.Substring(0, 4)))
                                    Ledger_VchNoExt = Ledger_DateVal.Substring(6, 2) & " " & getMonthName(Ledger_DateVal.Substring(4, 2)) & " " & Ledger_DateVal.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                ' When CDate rejects the text, the same display string is built
                                ' here anyway. If DATE is shorter than eight characters, including
                                ' a missing DATE left as "", Substring throws from this Catch.
                                ' That failure leaves the voucher loop for the Catch after it, so
                                ' the rest of the ledger's vouchers are not added.
                                Ledger_VchNoExt = Ledger_DateVal.Substring(6, 2) & " " & getMonthName(Ledger_DateVal.Substring(4, 2)) & " " & Ledger_DateVal.Substring(0, 4)
                            End Try
                            Try
                                ' ColumnCount is set to 8 before each added row so that cell
                                ' indexes 0 to 7 exist. The row layout is: 0 date text, 1 ledger
                                ' name, 2 voucher type, 3 voucher number, 4 amounts holding "-", 5
                                ' other amounts, 6 parent and 7 primary group.
                                DGV_DisplayExt.Refresh()
                                DGV_DisplayExt.ColumnCount = 8
                            Catch ex As Exception

                            End Try
                            ' This is the voucher's first row. The first ledger entry found in any
                            ' of the three lists below is written into it, and later entries each
                            ' get a new row.
                            DGV_DisplayExt.Rows.Add()
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ledger_VchNoExt
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Ledger_VchType
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Ledger_VchNo

                            ' entCount counts entries across all three lists of the voucher, not
                            ' per list, so the first-row rule spans LEDGERENTRIES.LIST,
                            ' ALLLEDGERENTRIES.LIST and the inventory allocations together. A
                            ' voucher with no entries in any list keeps one row with an empty
                            ' ledger and empty amounts.
                            Dim ledgerEntryNodes As XmlNodeList = nod.SelectNodes("LEDGERENTRIES.LIST")
                            Dim entCount As Integer = 0
                            For Each xmlNode_LedgerEntries As XmlNode In ledgerEntryNodes
                                If entCount = 0 Then
                                    Dim leName As String = ""
                                    Dim leAmt As String = ""
                                    Try
                                        ' A missing LEDGERNAME leaves both values "", and a
                                        ' missing AMOUNT after it leaves the amount "". An empty
                                        ' amount lands in cell 5 as "".
                                        leName = xmlNode_LedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                        leAmt = xmlNode_LedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = leName
                                    ' The sign picks the column: an amount holding "-" goes to
                                    ' cell 4 with the sign taken out, and any other goes to cell
                                    ' 5. For example, "-1500.00" puts "1500.00" in cell 4, and
                                    ' "1500.00" puts "1500.00" in cell 5.
                                    If leAmt.Contains("-") Then
                                        If leAmt.Contains("=") Then
                                            ' When the amount has "=", only the text after the
                                            ' first "=" is kept and its "-₹ " prefix is removed;
                                            ' for example, "x=-₹ 250" yields "250". Text after a
                                            ' second "=" is dropped, because only element 1 is
                                            ' taken.
                                            Dim leAmt_Para() As String = leAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt_Para(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt.Replace("-", "")
                                        End If
                                    Else
                                        If leAmt.Contains("=") Then
                                            Dim leAmt_Para() As String = leAmt.Split("=")
                                            ' Here " ₹ " with a space on both sides is removed.
                                            ' Other forms of the symbol stay until the cleanup
                                            ' after the ledger loop strips everything but digits
                                            ' and dots.
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt_Para(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt
                                        End If
                                    End If
                                Else
                                    ' Each later entry of this voucher adds its own row, which
                                    ' repeats the voucher's date text, type and number so that
                                    ' every row carries them.
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ledger_VchNoExt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Ledger_VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Ledger_VchNo

                                    Dim leName As String = ""
                                    Dim leAmt As String = ""
                                    Try
                                        leName = xmlNode_LedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                        leAmt = xmlNode_LedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = leName
                                    If leAmt.Contains("-") Then
                                        If leAmt.Contains("=") Then
                                            Dim leAmt_Para() As String = leAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt_Para(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt.Replace("-", "")
                                        End If
                                    Else
                                        If leAmt.Contains("=") Then
                                            Dim leAmt_Para() As String = leAmt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt_Para(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt
                                        End If
                                    End If
                                End If
                                entCount = entCount + 1
                            Next
                            Try
                                ' The count carries over from the list above, so an entry here
                                ' fills the voucher's first row only if LEDGERENTRIES.LIST had
                                ' none.
                                Dim xmlNodeListAccAlloc As XmlNodeList = nod.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each xmlNode_LedgerEntries As XmlNode In xmlNodeListAccAlloc
                                    If entCount = 0 Then
                                        Dim leName As String = ""
                                        Dim leAmt As String = ""
                                        Try
                                            leName = xmlNode_LedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                            leAmt = xmlNode_LedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = leName
                                        If leAmt.Contains("-") Then
                                            If leAmt.Contains("=") Then
                                                Dim leAmt_Para() As String = leAmt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt_Para(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt.Replace("-", "")
                                            End If
                                        Else
                                            If leAmt.Contains("=") Then
                                                Dim leAmt_Para() As String = leAmt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt_Para(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 8
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ledger_VchNoExt
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Ledger_VchType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Ledger_VchNo

                                        Dim leName As String = ""
                                        Dim leAmt As String = ""
                                        Try
                                            leName = xmlNode_LedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                            leAmt = xmlNode_LedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = leName
                                        If leAmt.Contains("-") Then
                                            If leAmt.Contains("=") Then
                                                Dim leAmt_Para() As String = leAmt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt_Para(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt.Replace("-", "")
                                            End If
                                        Else
                                            If leAmt.Contains("=") Then
                                                Dim leAmt_Para() As String = leAmt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt_Para(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt
                                            End If
                                        End If
                                    End If
                                    entCount = entCount + 1
                                Next
                            Catch ex As Exception

                            End Try
                            Try
                                ' Accounting allocations nested under each inventory entry are
                                ' read last. As with the list above, they add rows once the first
                                ' row is filled. An entry present in more than one list gets a row
                                ' for each.
                                Dim xmlNodeLIFOLI As XmlNodeList = nod.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each xmlNode_LedgerEntries As XmlNode In xmlNodeLIFOLI
                                    If entCount = 0 Then
                                        Dim leName As String = ""
                                        Dim leAmt As String = ""
                                        Try
                                            leName = xmlNode_LedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                            leAmt = xmlNode_LedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = leName
                                        If leAmt.Contains("-") Then
                                            If leAmt.Contains("=") Then
                                                Dim leAmt_Para() As String = leAmt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt_Para(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt.Replace("-", "")
                                            End If
                                        Else
                                            If leAmt.Contains("=") Then
                                                Dim leAmt_Para() As String = leAmt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt_Para(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 8
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ledger_VchNoExt
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Ledger_VchType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Ledger_VchNo

                                        Dim leName As String = ""
                                        Dim leAmt As String = ""
                                        Try
                                            leName = xmlNode_LedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                            leAmt = xmlNode_LedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = leName
                                        If leAmt.Contains("-") Then
                                            If leAmt.Contains("=") Then
                                                Dim leAmt_Para() As String = leAmt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt_Para(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = leAmt.Replace("-", "")
                                            End If
                                        Else
                                            If leAmt.Contains("=") Then
                                                Dim leAmt_Para() As String = leAmt.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt_Para(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = leAmt
                                            End If
                                        End If
                                    End If
                                    entCount = entCount + 1
                                Next
                            Catch ex As Exception

                            End Try

                        Next

                    Catch ex As Exception

                    End Try
                End If
            Next
            ' The lookup runs once, after all ledgers, and fills both cells 6 and 7 whenever
            ' either box is checked. The unchecked column is removed later on the sheet.
            If Chk_Parent.Checked = True Or Chk_PrimaryGroup.Checked = True Then
                Try
                    Dim strCon As New Odbc.OdbcConnection
                    Dim DT As New DataTable()
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each
                        ' picks its own DSN on port 9000. With neither size, the connection has no
                        ' connection string and Open fails; the Catch below swallows that, leaving
                        ' the group cells empty.
                        If IntPtr.Size = 4 Then
                            strCon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            strCon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try
                    Dim strsql As String = ""
                    ' The query returns each ledger's name, parent and primary group as DataTable
                    ' columns 0, 1 and 2.
                    strsql = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' The Finally closes the connection even when Fill fails. That failure still
                    ' goes to the outer Catch and skips the matching.
                    strCon.Open()
                    Try
                        Dim DA As New Odbc.OdbcDataAdapter(strsql, strCon)
                        DA.Fill(DT)
                    Finally
                        strCon.Close()
                    End Try
                    ' Every returned ledger is compared with every grid row by name, without
                    ' regard to case. When two returned ledgers match the same row, the later one
                    ' in the table wins.
                    For Each DTR As DataRow In DT.Rows
                        For index As Integer = 0 To DGV_DisplayExt.RowCount - 1
                            If LCase(DTR.Item(0)) = LCase(DGV_DisplayExt.Rows(index).Cells(1).Value) Then
                                DGV_DisplayExt.Rows(index).Cells(6).Value = DTR.Item(1)
                                DGV_DisplayExt.Rows(index).Cells(7).Value = DTR.Item(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            End If
            Try
                ' Amount cells are cleaned after all rows exist, since the Split and Replace steps
                ' above can leave symbols, commas or spaces.
                For i As Integer = 0 To DGV_DisplayExt.Rows.Count - 1 Step +1
                    If DGV_DisplayExt.Rows(i).Cells(4).Value IsNot Nothing Then
                        ' The "-" is removed here before filtering, though the filter below would
                        ' drop it as well.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim Str As String = CStr(DGV_DisplayExt.Rows(i).Cells(4).Value)
                        ' An empty string equals Nothing in this comparison, so "" is left as it
                        ' is.
                        If Str <> Nothing Then
                            ' For Each walks the string as it was when the loop began, while
                            ' Replace removes every copy of a non-digit at once. What remains is
                            ' digits and "." only; for example, "1,234.50 Dr" becomes "1234.50".
                            For Each ch In Str
                                Select Case ch
                                    Case Chr(46), Chr(48) To Chr(57)
                                        Str = Str
                                    Case Else
                                        Str = Str.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(i).Cells(4).Value = Str

                    End If

                    If DGV_DisplayExt.Rows(i).Cells(5).Value IsNot Nothing Then
                        ' Cell 5 gets the same filter, which also removes any "-" that reached it.
                        Dim Str As String = CStr(DGV_DisplayExt.Rows(i).Cells(5).Value)
                        If Str <> Nothing Then
                            For Each ch In Str
                                Select Case ch
                                    Case Chr(46), Chr(48) To Chr(57)
                                        Str = Str
                                    Case Else
                                        Str = Str.Replace(ch, String.Empty)
                                End Select
                            Next

                        End If

                        DGV_DisplayExt.Rows(i).Cells(5).Value = Str

                    End If

                Next
            Catch ex As Exception

            End Try
            ' Right alignment on the grid's two amount columns affects only the on-screen grid;
            ' the sheet's alignment is set separately below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' A run that added no rows, whether every ledger was empty, skipped or failed, still
            ' creates a sheet, but one holding only the notice.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                ' Worksheets.Add is given no Before and the active sheet as After, so the new
                ' sheet lands right after it and becomes the active sheet. That is why the
                ' renaming and writing below go through ActiveSheet.
                Dim wssheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim wsSheetname As String = GFName
                Try
                    ' The sheet is named "Vch_" plus the name ListOfSheetNames returns for GFName.
                    ' If Excel refuses it, for example because the name is taken or longer than 31
                    ' characters, the sheet keeps Excel's default name.
                    SheetFileName = ListOfSheetNames(wsSheetname)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                ' This exit comes after EndProgressBar at the top of this branch. It skips the
                ' temp file deletion and the final EndProgressBar.
                Exit Sub
            Else
                Tr_Bal = "No"
                Dim wssheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim wsSheetname As String = GFName
                Try
                    SheetFileName = ListOfSheetNames(wsSheetname)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 takes the grid's header texts, with grid column i going to sheet column i
                ' + 1, so grid cells 0 to 7 land in columns A to H.
                For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString()
                Next
                Dim oRng As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = Missing.Value
                With oRng
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Copying without header text and pasting at A2 puts the data directly under
                    ' the row 1 headers. The grid travels as Unicode tab-separated text through
                    ' the Windows clipboard, which replaces whatever the user had there.
                    DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_DisplayExt.SelectAll()
                    ' Concatenate the data of every cell into a string
                    Dim dataStr As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataStr, TextDataFormat.UnicodeText)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").select
                    Globals.ThisAddIn.Application.ActiveSheet.Paste
                End With
                releaseObject1(oRng)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes fixes the split above that row, so the header
                ' row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Dim colum As Object = Nothing
                ' Column widths above 80 are capped at 80 and the column is set to wrap, so long
                ' names or narrations grow downward instead of widening the sheet.
                For colum = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count() - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colum + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colum + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colum + 1).select
                Next
                Try
                    ' Column A is aligned right here, after the left alignment set for it above.
                    ' D, E and F (the voucher number and the two amount columns) are
                    ' right-aligned, and G and H (parent and primary group) are left-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.Cells(1, 1).Select
                Catch ex As Exception

                End Try
                Try
                    ' Columns E and F hold grid cells 4 and 5, the amounts, and get Excel's
                    ' built-in Comma style with thousands separators and two decimals.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    ' H is deleted before G because deleting G first would shift the primary group
                    ' column into G, and the second delete would then hit the wrong column.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete
                    End If
                Catch ex As Exception

                End Try
                Try
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Delete
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                EndProgressBar()
                Try
                    ' test_Db.XML exists only if some reply needed the file fallback. This branch
                    ' deletes it, and the no-records branch does not.
                    If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                        File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
                FreezeHeaderRow()
                Try
                    EmpCol()
                    HormoniseColName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' AutoFilter on A1 puts filter buttons on the header row of the pasted block.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            End If
        Catch ex As Exception

        End Try
        ' Reached after the rows branch ends and after the outermost Catch. The connection-error
        ' exit and the no-records exit return before it.
        EndProgressBar()
    End Sub

End Class
