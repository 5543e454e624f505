' Turns the vouchers of the ledgers checked in Chk_SelectLedger into one formatted Excel sheet.
' For each ledger the name is escaped for XML and placed in a one-year export request held in
' RequestXML. The text returned by Response_TallyRequest is then repaired, stripped of encoded
' line breaks and parsed, and each voucher becomes grid rows in DGV_DisplayExt, one per ledger
' entry. After all ledgers, the amount cells are cut down to digits and dots, and a new sheet is
' added after the active one. The grid reaches that sheet through the clipboard, and then column
' widths, alignments, freezing and the filter are set. The work relies on shared fields such as
' Ledger, RequestXML, LedgerNameContainsGST and SheetFileName, and on the new sheet staying the
' active sheet for every later ActiveSheet call.
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports System.IO.Path
Imports System.Text
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one sheet from the vouchers of every ledger checked in Chk_SelectLedger. Rows collect
    ''' in DGV_DisplayExt first and reach the sheet by a clipboard paste. Grid columns are: 0 date, 1
    ''' entry ledger, 2 voucher type, 3 voucher number, 4 amounts carrying a minus sign, 5 other
    ''' amounts, 6 party, 7 narration.
    ''' </summary>
    Private Sub VouchersInLedgers_Advances2Staff()
        ' This message covers the first request. Inside the loop the progress display is ended and
        ' shown again with the ledger's own name, so the user can see which ledger is being read.
        processThread.Show("Extracting the Results...Please wait...")
        ' Screen updating and alerts stay off for the whole run, so adding, renaming and deleting
        ' sheets does not prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Rows are added by hand below, so the grid is emptied and unbound first. Rows from all
        ' checked ledgers then collect in this one grid.
        DGV_DisplayExt.Rows.Clear()
        DGV_DisplayExt.DataSource = Nothing
        ' Errors that escape the steps in this block land in its catch, which stops the ledger
        ' loop and the sheet building at that point. The steps written after this block still run
        ' afterwards on whatever sheet is active.
        Try
            Call StartProgressBar1()
            ' vouchers holds the text for the current ledger only. It holds the raw response
            ' first, then the repaired and cleaned text that is parsed.
            Dim vouchers As String = Nothing
            ' RequestXML is a field, not a local. Each pass of the loop sets it just before
            ' Response_TallyRequest is called with no arguments.
            RequestXML = Nothing
            ' Checked ledgers are processed in list order, and their rows follow one another in
            ' the grid in that same order. The sheet therefore groups vouchers by ledger in the
            ' order the ledgers were checked.
            For Each item In Chk_SelectLedger.CheckedItems
                ' Ledger is a field, so after the run it holds the escaped form of the last
                ' checked ledger, for example "A &amp; B" rather than "A & B".
                Ledger = item.ToString
                ' The name goes into the request XML as text, so a bare ampersand would make the
                ' request malformed. Each check below runs in turn, so every listed character
                ' found is escaped.
                If Ledger.Contains("&") = True Then
                    ' The ampersand is escaped before any other character, so the "&" inside each
                    ' "&#...;" reference added below is not escaped a second time. Swapping the
                    ' order would turn "&#194;" into "&amp;#194;".
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception

                    End Try
                End If
                ' Double quotes are dropped rather than escaped because the request wraps the name
                ' in literal double quotes inside CHILDOF. A ledger named 'Rent "Office"' is
                ' requested as 'Rent Office'.
                If Ledger.Contains("""") = True Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each letter in this list is rewritten as a decimal numeric character reference,
                ' so "Â" in the name is sent as "&#194;". The reference left in Ledger is also
                ' what the response repair further down tests for when it picks a replacement
                ' letter.
                If (Ledger.Contains("Â") = True) Then
                    Try
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception

                    End Try

                End If
                If (Ledger.Contains("Ĉ") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ĉ", "&#264;")
                    Catch ex As Exception

                    End Try


                End If
                If (Ledger.Contains("Ê") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ê", "&#202;")
                    Catch ex As Exception

                    End Try

                End If
                If (Ledger.Contains("Ĝ") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ĝ", "&#284;")
                    Catch ex As Exception

                    End Try

                End If
                If (Ledger.Contains("Ĥ") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ĥ", "&#292;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Î") = True) Then
                    Try
                        Ledger = Ledger.Replace("Î", "&#206;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ĵ") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ĵ", "&#308;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ô") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ô", "&#212;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŝ") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ŝ", "&#348;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Û") = True) Then
                    Try
                        Ledger = Ledger.Replace("Û", "&#219;")
                    Catch ex As Exception

                    End Try

                End If
                If (Ledger.Contains("Ŵ") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ŵ", "&#372;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ŷ") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ŷ", "&#374;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("Ẑ") = True) Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception

                    End Try
                End If
                ' The lowercase letters follow with the same treatment, each mapped to its own
                ' reference, for example "ê" to "&#234;".
                If (Ledger.Contains("â") = True) Then
                    Try
                        Ledger = Ledger.Replace("â", "&#226;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĉ") = True) Then
                    Try
                        Ledger = Ledger.Replace("ĉ", "&#265;")
                    Catch ex As Exception

                    End Try

                End If
                If (Ledger.Contains("ê") = True) Then
                    Try
                        Ledger = Ledger.Replace("ê", "&#234;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĝ") = True) Then
                    Try
                        Ledger = Ledger.Replace("ĝ", "&#285;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĥ") = True) Then
                    Try
                        Ledger = Ledger.Replace("ĥ", "&#293;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("î") = True) Then
                    Try
                        Ledger = Ledger.Replace("î", "&#238;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ĵ") = True) Then
                    Try
                        Ledger = Ledger.Replace("ĵ", "&#309;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ô") = True) Then
                    Try
                        Ledger = Ledger.Replace("ô", "&#244;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŝ") = True) Then
                    Try
                        Ledger = Ledger.Replace("ŝ", "&#349;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("û") = True) Then
                    Try
                        Ledger = Ledger.Replace("û", "&#251;")
                    Catch ex As Exception

                    End Try

                End If
                If (Ledger.Contains("ŵ") = True) Then
                    Try
                        Ledger = Ledger.Replace("ŵ", "&#373;")
                    Catch ex As Exception

                    End Try
                End If
                If (Ledger.Contains("ŷ") = True) Then
                    Try
                        Ledger = Ledger.Replace("ŷ", "&#375;")
                    Catch ex As Exception

                    End Try
                End If
                ' This Else belongs only to the last test, the one for "ẑ". It runs whenever the
                ' name has no "ẑ", whatever the earlier tests did.
                If (Ledger.Contains("ẑ") = True) Then
                    Try
                        Ledger = Ledger.Replace("ẑ", "&#7825;")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                ' This Try covers building the request, the call and the response repair. Its
                ' catch is the one that stops the whole run.
                Try
                    ' Both options send the same request text. RequestXML is not reset inside the
                    ' loop, so if neither option is checked the previous ledger's request stays in
                    ' place.
                    If Rb_TallyGateway.Checked = True Then
                        ' FROM and TO span one financial year, April 1 to March 31. With gReMinVal
                        ' 2023 and gReMaxVal 2024 the range is 01/04/2023 to 31/03/2024. Both
                        ' dates sit inside double quotes in the element text.
                        RequestXML = "<ENVELOPE>" & _
                        "<HEADER>" & _
                        "<VERSION>1</VERSION>" & _
                        "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                        "<TYPE>Collection</TYPE>" & _
                        "<ID>Vouchers of Party</ID>" & _
                        "</HEADER>" & _
                        "<BODY>" & _
                        "<DESC>" & _
                        "<STATICVARIABLES>" & _
                        "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                        "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" & _
                        "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" & _
                        "</STATICVARIABLES>" & _
                        "<TDL>" & _
                        "<TDLMESSAGE>" & _
                        "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                        "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                        "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                        "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                        "</COLLECTION>" & _
                        "</TDLMESSAGE>" & _
                        "</TDL>" & _
                        "</DESC>" & _
                        "</BODY>" & _
                        "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' With the name escaped as above, a ledger named A & B appears in the
                        ' request as <CHILDOF>"A &amp; B"</CHILDOF>, with the quotes inside the
                        ' element text.
                        RequestXML = "<ENVELOPE>" & _
                       "<HEADER>" & _
                       "<VERSION>1</VERSION>" & _
                       "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                       "<TYPE>Collection</TYPE>" & _
                       "<ID>Vouchers of Party</ID>" & _
                       "</HEADER>" & _
                       "<BODY>" & _
                       "<DESC>" & _
                       "<STATICVARIABLES>" & _
                       "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                       "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                       "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" & _
                       "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" & _
                       "</STATICVARIABLES>" & _
                       "<TDL>" & _
                       "<TDLMESSAGE>" & _
                       "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                       "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                       "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                       "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & _
                       "</COLLECTION>" & _
                       "</TDLMESSAGE>" & _
                       "</TDL>" & _
                       "</DESC>" & _
                       "</BODY>" & _
                       "</ENVELOPE>"
                    End If

                    ' Clearing here means a ledger never starts out with the previous ledger's
                    ' response text.
                    vouchers = Nothing
                    ' A Nothing result makes the Replace calls below throw. The empty catches
                    ' absorb those exceptions and vouchers stays Nothing, so the empty-response
                    ' test further down skips this ledger without showing an error.
                    vouchers = Response_TallyRequest()
                    Try
                        If Ledger.Contains("&#194;") = True Then
                            Try
                                vouchers = vouchers.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#264;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#202;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#284;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#292;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#206;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#308;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#212;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#348;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#219;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Û")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#372;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#374;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#7824;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#226;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#265;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#234;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#285;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#293;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#238;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#309;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#244;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#349;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#251;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#373;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#375;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf (Ledger.Contains("&#7825;") = True) Then
                            Try
                                vouchers = vouchers.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                vouchers = vouchers.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            ' Names sent without a character reference, including names with an
                            ' escaped ampersand, have every "?" removed from the whole response.
                            vouchers = vouchers.Replace("?", "")
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failure while building the request or reading the response ends the whole
                    ' run. Ledgers later in the checked list are not requested and no sheet is
                    ' made.
                    EndProgressBar()
                    ' The user sees the exception text after the fixed prefix. ScreenUpdating is
                    ' restored on the next line, but DisplayAlerts is left False.
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' Exit Sub here also skips every step after the outer Try, so EmpRow, the
                    ' column H layout, the filter and the Sheet1 deletion do not run. Rows already
                    ' gathered from earlier ledgers stay in the grid and never reach a sheet.
                    Exit Sub
                End Try

                Try
                    ' HttpReplace is called again in its own Try, so a failure there is ignored
                    ' and the ledger still goes on to parsing.
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' The progress display is ended before the ledger-specific message is shown. It is
                ' ended again on each path that leaves this ledger early.
                EndProgressBar()
                ' The message shows the escaped name, e.g. "&amp;" in place of "&".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In Visual Basic this test is true for an empty string as well as Nothing. A
                ' ledger with an empty response is skipped and the next ledger is requested.
                If vouchers = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    ' The references are removed as plain text before Load, so the parser never
                    ' turns them into characters. "Paid&#13;&#10;cash" becomes "Paidcash", with no
                    ' space put in their place.
                    Dim originalString As String = vouchers
                    ' Encoded line breaks and &quot; are removed from the raw text before parsing.
                    ' Narrations come out on one line and without double quotes.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    ' The CRLF pair comes first in the alternation, so it is removed as one match.
                    ' The single &#10; and &#13; alternatives catch line breaks that appear on
                    ' their own.
                    Dim rgx As New System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim result As String = rgx.Replace(originalString, "") 'Removes line breaks And sets The string
                    vouchers = result
                Catch ex As Exception

                End Try

                Try
                    ' Character 5 is not allowed in XML 1.0 and would make Load fail, so it
                    ' becomes a space.
                    vouchers = vouchers.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    ' A fresh document is made for each ledger, so nodes from one response never
                    ' mix with those of the next.
                    Dim vouchersDoc As New XmlDocument
                    ' With no resolver, Load does not fetch external DTDs or entities named in the
                    ' response.
                    vouchersDoc.XmlResolver = Nothing
                    Try
                        ' Loading through a StringReader parses the text in memory. The file path
                        ' below is used only when this parse throws.
                        vouchersDoc.Load(New StringReader(vouchers))
                    Catch ex As Exception
                        ' When the text does not parse, the document is loaded from test_Db.XML
                        ' under pfFolderPath after GetNewXMLFile. If that load fails too, the
                        ' catch below skips the rest of this ledger.
                        Call GetNewXMLFile(vouchers)
                        vouchersDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' Only VOUCHER elements under the collection are read. An empty list adds no
                    ' rows for this ledger.
                    Dim vouchersList As XmlNodeList = vouchersDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' Each voucher here, other than an Attendance one, adds at least one row, even
                    ' when it has no ledger entries. In that case cells 1, 4 and 5 of its row stay
                    ' empty.
                    For Each voucher_node As XmlNode In vouchersList
                        ' These locals start empty for each voucher, so a field missing from one
                        ' voucher shows as blank rather than as the previous voucher's value.
                        ' VoucherNarration and NewSheetDate start as Nothing and reach the grid
                        ' that way when they are not found.
                        Dim VoucherDate As String = ""
                        Dim VoucherType As String = ""
                        Dim VoucherNumber As String = ""
                        Dim PartyLedgerName As String = ""
                        Dim VoucherNarration As String = Nothing
                        Dim NewSheetDate As String = Nothing
                        ' "NO" is the default, so a voucher without an ISOPTIONAL node, or one
                        ' that fails before it is read, keeps its plain number.
                        Dim Check_Optional_Voucher As String = "NO"
                        ' Reset per voucher. It collects each entry's ledger name followed by " ,
                        ' ", so entries A and B give "A , B , " with a count of 2.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0

                        Try
                            ' These fields share one Try. A missing VOUCHERTYPENAME leaves type
                            ' and number empty and skips the Attendance test. A missing ISOPTIONAL
                            ' keeps the number already read.
                            VoucherDate = voucher_node.SelectSingleNode("DATE").InnerText
                            VoucherType = voucher_node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers add no rows.
                                If VoucherType = "Attendance" Then
                                    ' Continue For inside this Try moves straight to the next
                                    ' voucher. No row has been added for this voucher yet, so
                                    ' nothing of it reaches the grid.
                                    Continue For
                                End If
                            Catch ex As Exception

                            End Try
                            VoucherNumber = voucher_node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Check_Optional_Voucher = voucher_node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' Optional vouchers stay in the list, marked by a prefix on the
                            ' number, e.g. "(Optional) 12".
                            If LCase(Check_Optional_Voucher) = LCase("Yes") Then
                                ' LCase on both sides makes the test case-insensitive, so "Yes",
                                ' "yes" and "YES" all mark the voucher.
                                VoucherNumber = "(Optional) " & VoucherNumber
                            End If

                        Catch ex As Exception

                        End Try
                        Try
                            ' A voucher without PARTYNAME keeps "", and every row it adds shows a
                            ' blank party cell.
                            PartyLedgerName = voucher_node.SelectSingleNode("PARTYNAME").InnerText

                        Catch ex As Exception

                        End Try
                        Try
                            VoucherNarration = voucher_node.SelectSingleNode("NARRATION").InnerText
                            ' The regex already stripped these references before parsing. This
                            ' Replace therefore acts only on narration text that still spells out
                            ' the sequence after entities are decoded, for example where the
                            ' response held "&amp;#13;&amp;#10;".
                            VoucherNarration = VoucherNarration.Replace("&#13;&#10;", "")
                        Catch ex As Exception
                        End Try
                        Try
                            ' DATE is taken as eight digits: year, month, day. "20230415" gives
                            ' "15 ", then getMonthName("04"), then " 2023". If CDate rejects the
                            ' text, the catch builds the same string.
                            If VoucherDate IsNot Nothing AndAlso VoucherDate <> "" Then
                                ' The CDate result is overwritten on the next line, so CDate
                                ' serves as a check here. A missing or empty DATE skips both lines
                                ' and leaves NewSheetDate as Nothing, which gives an empty date
                                ' cell.
                                NewSheetDate = CDate(VoucherDate.Substring(6, 2) & "/" & VoucherDate.Substring(4, 2) & "/" & VoucherDate.Substring(0, 4))
                                NewSheetDate = VoucherDate.Substring(6, 2) & " " & getMonthName((VoucherDate.Substring(4, 2))) & " " & VoucherDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' If DATE is shorter than eight characters, Substring throws again
                            ' here with no Try around it. That exception reaches the empty catch
                            ' around the voucher loop, so the rest of this ledger's vouchers are
                            ' skipped and the next ledger is requested.
                            NewSheetDate = VoucherDate.Substring(6, 2) & " " & getMonthName((VoucherDate.Substring(4, 2))) & " " & VoucherDate.Substring(0, 4)
                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Eight columns must exist before cells 0 to 7 are written. Setting
                            ' ColumnCount before each Add keeps that true even after the grid was
                            ' cleared.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try

                        ' This row belongs to the voucher. The first entry found in any of the
                        ' three entry lists below fills its ledger and amount cells. Only this row
                        ' gets the narration.
                        DGV_DisplayExt.Rows.Add()
                        ' Cells 1, 4 and 5 are left empty here and are filled by the first ledger
                        ' entry found below.
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = NewSheetDate
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedgerName
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = VoucherNarration

                        ' The path has no "/" prefix, so only the direct LEDGERENTRIES.LIST
                        ' children of this voucher are read.
                        Dim ledgerList As XmlNodeList = voucher_node.SelectNodes("LEDGERENTRIES.LIST")
                        ' ledger_Count carries on across LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST
                        ' and the inventory allocations. Only the very first entry of the voucher
                        ' fills the row already added. Every later entry adds a row that repeats
                        ' date, type, number and party.
                        Dim ledger_Count As Integer = 0
                        For Each ledger_node As XmlNode In ledgerList
                            ' Take a voucher with one LEDGERENTRIES.LIST entry and two
                            ' ALLLEDGERENTRIES.LIST entries. The count goes 0, 1, 2: the first
                            ' entry fills the voucher's own row and the other two each add a row,
                            ' three rows in all.
                            If ledger_Count = 0 Then

                                Dim Voucher_LedgerName As String = ""
                                Dim Voucher_Amount As String = ""

                                Try
                                    ' The name is added to LedgerNameContainsGST and counted
                                    ' before AMOUNT is read, so an entry with a name but no AMOUNT
                                    ' still counts. An entry without LEDGERNAME throws first and
                                    ' is neither listed nor counted.
                                    Voucher_LedgerName = ledger_node.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST = LedgerNameContainsGST & Voucher_LedgerName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    Voucher_Amount = ledger_node.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                ' A missing LEDGERNAME puts "" here. A missing AMOUNT leaves the
                                ' amount as "", which falls through to cell 5.
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Voucher_LedgerName

                                ' A minus sign sends the amount to cell 4, otherwise to cell 5.
                                ' Where the value holds "=", only the part after the first "=" is
                                ' kept. "x = -₹ 8300.00" splits into "x " and " -₹ 8300.00", which
                                ' becomes " 8300.00". The cleanup after the loop drops the leading
                                ' space.
                                If Voucher_Amount.Contains("-") = True Then
                                    If Voucher_Amount.Contains("=") = True Then
                                        Dim Check_Dr_eucAmount As String() = Voucher_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Check_Dr_eucAmount(1).Replace("-₹ ", "")
                                    Else
                                        ' Without "=", the minus is removed and the rest goes to
                                        ' cell 4, so "-1500.00" becomes "1500.00".
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Voucher_Amount.Replace("-", "")
                                    End If
                                Else
                                    ' Values with "=" lose " ₹ " from the part after "=". Anything
                                    ' else left over is removed by the digit cleanup after the
                                    ' loop.
                                    If Voucher_Amount.Contains("=") = True Then
                                        Dim Check_Cr_euctAmount As String() = Voucher_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Check_Cr_euctAmount(1).Replace(" ₹ ", "")
                                    Else
                                        ' A plain value such as "1500.00" goes to cell 5
                                        ' unchanged. The cleanup after the loop leaves it as it
                                        ' is, because it holds only digits and a dot.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Voucher_Amount
                                    End If

                                End If

                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = NewSheetDate
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedgerName

                                Dim Voucher_LedgerName As String = ""
                                Dim Voucher_Amount As String = ""

                                Try
                                    Voucher_LedgerName = ledger_node.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST = LedgerNameContainsGST & Voucher_LedgerName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    Voucher_Amount = ledger_node.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Voucher_LedgerName

                                If Voucher_Amount.Contains("-") = True Then
                                    If Voucher_Amount.Contains("=") = True Then
                                        Dim Check_Dr_eucAmount As String() = Voucher_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Check_Dr_eucAmount(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Voucher_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Voucher_Amount.Contains("=") = True Then
                                        Dim Check_Cr_euctAmount As String() = Voucher_Amount.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Check_Cr_euctAmount(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Voucher_Amount
                                    End If

                                End If
                            End If

                            ' The count goes up even when the entry's fields were missing. A blank
                            ' first entry therefore still makes the next entry add a new row
                            ' instead of filling the voucher's row.
                            ledger_Count = ledger_Count + 1
                        Next
                        Try
                            ' Handled like LEDGERENTRIES.LIST. The count continues from there, so
                            ' these entries add new rows unless no entry came before.
                            Dim list_ALLLEDGERENTRIES_LIST As XmlNodeList = voucher_node.SelectNodes("ALLLEDGERENTRIES.LIST")

                            ' If a voucher carries entries in both LEDGERENTRIES.LIST and
                            ' ALLLEDGERENTRIES.LIST, rows are added for the entries of both lists.
                            For Each ledger_node As XmlNode In list_ALLLEDGERENTRIES_LIST
                                If ledger_Count = 0 Then

                                    Dim Voucher_LedgerName As String = ""
                                    Dim Voucher_Amount As String = ""

                                    Try
                                        Voucher_LedgerName = ledger_node.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & Voucher_LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        Voucher_Amount = ledger_node.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Voucher_LedgerName

                                    If Voucher_Amount.Contains("-") = True Then
                                        If Voucher_Amount.Contains("=") = True Then
                                            Dim Check_Dr_eucAmount As String() = Voucher_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Check_Dr_eucAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Voucher_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Voucher_Amount.Contains("=") = True Then
                                            Dim Check_Cr_euctAmount As String() = Voucher_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Check_Cr_euctAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Voucher_Amount
                                        End If

                                    End If

                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = NewSheetDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedgerName

                                    Dim Voucher_LedgerName As String = ""
                                    Dim Voucher_Amount As String = ""

                                    Try
                                        Voucher_LedgerName = ledger_node.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & Voucher_LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        Voucher_Amount = ledger_node.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Voucher_LedgerName

                                    If Voucher_Amount.Contains("-") = True Then
                                        If Voucher_Amount.Contains("=") = True Then
                                            Dim Check_Dr_eucAmount As String() = Voucher_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Check_Dr_eucAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Voucher_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Voucher_Amount.Contains("=") = True Then
                                            Dim Check_Cr_euctAmount As String() = Voucher_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Check_Cr_euctAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Voucher_Amount
                                        End If

                                    End If
                                End If

                                ledger_Count = ledger_Count + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' Ledger allocations nested under inventory entries are handled the
                            ' same way and continue the same count.
                            Dim invloop1 As XmlNodeList = voucher_node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            ' The two-step path picks the ACCOUNTINGALLOCATIONS.LIST children of
                            ' each ALLINVENTORYENTRIES.LIST child, in document order. The
                            ' inventory entries themselves add no rows; their allocations do.
                            For Each invloop1_node As XmlNode In invloop1
                                If ledger_Count = 0 Then

                                    Dim Voucher_LedgerName As String = ""
                                    Dim Voucher_Amount As String = ""

                                    Try
                                        Voucher_LedgerName = invloop1_node.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & Voucher_LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        Voucher_Amount = invloop1_node.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Voucher_LedgerName

                                    If Voucher_Amount.Contains("-") = True Then
                                        If Voucher_Amount.Contains("=") = True Then
                                            Dim Check_Dr_eucAmount As String() = Voucher_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Check_Dr_eucAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Voucher_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Voucher_Amount.Contains("=") = True Then
                                            Dim Check_Cr_euctAmount As String() = Voucher_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Check_Cr_euctAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Voucher_Amount
                                        End If

                                    End If

                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = NewSheetDate
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedgerName

                                    Dim Voucher_LedgerName As String = ""
                                    Dim Voucher_Amount As String = ""

                                    Try
                                        Voucher_LedgerName = invloop1_node.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & Voucher_LedgerName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        Voucher_Amount = invloop1_node.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Voucher_LedgerName

                                    If Voucher_Amount.Contains("-") = True Then
                                        If Voucher_Amount.Contains("=") = True Then
                                            Dim Check_Dr_eucAmount As String() = Voucher_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Check_Dr_eucAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Voucher_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Voucher_Amount.Contains("=") = True Then
                                            Dim Check_Cr_euctAmount As String() = Voucher_Amount.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Check_Cr_euctAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Voucher_Amount
                                        End If

                                    End If
                                End If

                                ledger_Count = ledger_Count + 1
                            Next
                        Catch ex As Exception

                        End Try


                    Next
                Catch ex As Exception

                End Try

            Next

            ' number to text..
            Try
                ' Cell 4 loses every "-". Both amount cells keep only digits and ".": " 8,300.00"
                ' becomes "8300.00".
                For k As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    ' Cells never written by the voucher loop hold Nothing and are skipped, so a
                    ' row whose amount went to cell 5 keeps cell 4 empty.
                    If DGV_DisplayExt.Rows(k).Cells(4).Value Is Nothing Then
                    Else
                        DGV_DisplayExt.Rows(k).Cells(4).Value = DGV_DisplayExt.Rows(k).Cells(4).Value.ToString().Replace("-", "")
                        ' Assigning the cell value to a String converts it. An empty text compares
                        ' equal to Nothing in Visual Basic, so "" skips the digit filter and is
                        ' written back as "".
                        Dim myVal As String = DGV_DisplayExt.Rows(k).Cells(4).Value
                        If myVal = Nothing Then
                        Else
                            ' The loop walks the original string even though myVal is reassigned,
                            ' and each unwanted character is removed wherever it occurs in myVal.
                            ' "₹ 1,500.00" becomes "1500.00".
                            For Each c As Char In myVal               ' only digits remained.
                                Select Case c
                                    Case "0"c To "9"c, "."c   ' number
                                    Case Else
                                        myVal = myVal.Replace(c, String.Empty)      ' text
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(k).Cells(4).Value = myVal
                    End If

                    If DGV_DisplayExt.Rows(k).Cells(5).Value Is Nothing Then
                    Else
                        ' Cell 5 gets the same digit-and-dot filter but not the separate minus
                        ' removal. A "-" here is dropped by the filter itself.
                        Dim myVal As String = DGV_DisplayExt.Rows(k).Cells(5).Value
                        If myVal = Nothing Then
                        Else
                            For Each c As Char In myVal               ' only digits remained.
                                Select Case c
                                    Case "0"c To "9"c, "."c   ' number
                                    Case Else
                                        myVal = myVal.Replace(c, String.Empty)      ' text
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(k).Cells(5).Value = myVal
                    End If

                Next
            Catch ex As Exception

            End Try

            ' These alignments change only how the grid displays. The sheet gets its own alignment
            ' after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            GFName = "DayBook_Extract"
            ' With no rows from any ledger, a sheet with only "No Records Found" in bold A1 is
            ' added. The run ends here and skips the later formatting steps.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                ' no records found.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim FileName As String = "Advances2Staff"
                Try
                    SheetFileName = ListOfSheetNames(FileName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' FormulaR1C1 given plain text stores it in A1 as a constant value.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                ' Exit Sub here leaves ScreenUpdating and DisplayAlerts False, as they were set at
                ' the start. It also skips the test_Db.XML removal and the steps after the outer
                ' Try.
                Exit Sub
            End If


            ' The second argument is After, so the new sheet goes right after the active one and
            ' becomes active. Every later step works on ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim FileNam As String = "Advances2Staff"
            Try
                ' The name is "Vch_" plus ListOfSheetNames' result. If Excel rejects it, for
                ' example over 31 characters or a duplicate, the default sheet name stays.
                SheetFileName = ListOfSheetNames(FileNam)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' One header per grid column goes into row 1, so eight columns fill A1 to H1, matching
            ' the eight cells written per row.
            For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString()
                'worksheet's cells starts from 1, 1. It's not 0, 0 as in datagridview
            Next
            ' The sheet is held as a late-bound Object, so the members used under the With are
            ' resolved at run time.
            Dim Worksheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With Worksheet
                ' misValue passes Missing.Value for the optional second cell, so the range is just
                ' A1 and the whole first row becomes bold.
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Data is pasted without grid headers at A3, under the headers written in row 1,
                ' so row 2 starts empty.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' SelectAll selects every cell, so the copied text covers all rows and all eight
                ' columns, with tabs between cells and line breaks between rows. Empty cells still
                ' keep their tab, which holds each value in its own column after the paste.
                DGV_DisplayExt.SelectAll()
                Dim dataObj As DataObject = DGV_DisplayExt.GetClipboardContent
                ' TryCast gives Nothing rather than throwing if the copied content has no Unicode
                ' text form.
                Dim str2 As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                ' This replaces whatever the user had on the clipboard.
                Clipboard.SetText(str2, TextDataFormat.UnicodeText)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                ' Excel splits the pasted tab-separated text into columns starting at A3, so grid
                ' column 0 lands in A and column 7 in H.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ReleaseObject1(Worksheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Align Left Alignment for All Columns
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            ' UsedRange here spans the header row, the empty row 2 and the pasted rows. All of
            ' them are set top and left before the per-column alignments below replace the
            ' horizontal setting.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            ' Row 1 is centred and bolded here, after the sheet-wide left alignment, so the
            ' headers stand apart from the data.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Autofit widths above 80 are capped at 80 with wrapping, so long text does not widen
            ' a column past that.
            For Col As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Col runs from 0 to the used column count minus 1, and UsedRange starts at A1
                ' because of the header row. With eight columns, Col + 1 visits A to H.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1).entirecolumn.select

                ' ColumnWidth is read from the selected whole column after the autofit above. A
                ' width of 95 becomes 80 with wrapping, while 60 is left as it is.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1).entirecolumn.WrapText = True

                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1).select

            Next

            ' These alignments are applied last, so they override the sheet-wide and column A
            ' alignments set above.
            Try
                ' Following the grid layout, A holds dates, D voucher numbers, and E and F
                ' amounts; these are aligned right. B holds the entry ledger, C the type, G the
                ' party and H the narration; these are aligned left.
                Globals.ThisAddIn.Application.Cells(1, 1).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 2).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 3).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).select

            Catch ex As Exception

            End Try


            Try
                ' The amounts pasted in E and F hold only digits and a dot, so Excel takes them as
                ' numbers for the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            EndProgressBar()
            Try
                ' Removes the file used by the parse fallback.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Screen updating and alerts are switched back on here only when an error escapes the
            ' steps above.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        ' These steps run after the outer Try whether or not it failed, but not after the
        ' no-records exit.
        Try
            EmpRow()
        Catch ex As Exception

        End Try

        ' This block also runs after an error in the steps above, so the column H width and the
        ' filter land on whatever sheet is active at that moment.
        Try
            ' Column H receives the narration. It is set to 50 wide with wrapping, after the 80
            ' cap above.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 50
            With Globals.ThisAddIn.Application.Selection
                .WrapText = True
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' With no arguments, AutoFilter toggles the filter on the region around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter

        Catch ex As Exception

        End Try

        Try
            CheckRecordsAvailableOrNot()
        Catch ex As Exception

        End Try

        ' The outer catch does not end the progress display, so this call covers a run that failed
        ' part way. On a normal run the display was already ended before the file removal.
        EndProgressBar()

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Alerts are off so Excel does not ask before deleting. If no sheet is named "Sheet1",
            ' the error is ignored.
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
        Catch ex As Exception

        End Try

        ' Row 1 is centred and bolded again as the very last step, on whatever sheet is active at
        ' this point, including after the outer catch.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
    End Sub
End Class
