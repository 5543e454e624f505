' Builds one XML export request for each ledger ticked in Chk_SelectLedger and sends it through
' Response_TallyRequest. It repairs and cleans the text reply, parses it with XmlDocument and
' appends one DGV_DisplayExt row for each accounting entry of each voucher. After all ledgers are
' read, the amount columns are reduced to digits and dots. The grid is then copied through the
' clipboard into a new worksheet, which is formatted, filtered and frozen. State travels through
' form fields: Ledger and RequestXML are set before each request, and LedgerNameContainsGST with
' its count is rebuilt for every voucher. When no row was collected, a sheet reading "No Records
' Found" is added instead.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

#Region "---Purchases"

    'Vouchers in Ledgers to be errorfree
    Private Sub VouchersInLedgers_Advances4Suppliers()
        ' The status text appears before any work starts. Screen updating and alerts stay off
        ' while sheets are added and formatted. The catch near the end of this method turns both
        ' back on only when the main block throws.
        WINCER_PF.processThread.Show("Extracting the Results...Please wait...")
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            ' EndProgressBar is called after every ledger's request and again on each exit path
            ' below, so it runs many times for this single start.
            Call StartProgressBar1()
            ' Declared once outside the ledger loop and overwritten for each ledger. Nothing
            ' carries over from one reply to the next, because the reset below runs before every
            ' request.
            Dim responseFromServer As String = Nothing
            ' RequestXML is a shared field. If neither radio button is checked, no request is
            ' built: the field stays Nothing for the first ledger and keeps the previous ledger's
            ' request for later ones.
            RequestXML = Nothing
            ' Each ticked ledger is handled on its own: one request, one reply, and its voucher
            ' rows appended to the grid. Rows from earlier ledgers stay, so the grid holds all
            ' ledgers together by the end of the loop. Ledger is a shared field reassigned per
            ' item, and everything after the escaping reads its escaped form.
            For Each LdgSelect In Chk_SelectLedger.CheckedItems
                Ledger = LdgSelect.ToString
                ' The name is placed inside a hand-built XML string, so '&' must become '&amp;' or
                ' the request is not well-formed. Double quotes are dropped because CHILDOF wraps
                ' the name in double quotes. The accented letters become numeric character
                ' references, so the request carries them as plain ASCII. Each check below runs in
                ' turn, so a name is rewritten for every listed character it contains.
                If Ledger.Contains("&") Then
                    Try
                        ' '&' is escaped before any accented letter is replaced. If this step came
                        ' later, the '&' that starts each numeric reference such as "&#194;" would
                        ' itself become "&amp;#194;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains(Chr(34)) Then
                    Try
                        ' Example: a name written 12" Pipes is sent as 12 Pipes, so the quote
                        ' cannot end the quoted CHILDOF value early.
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("Â") Then
                    Try
                        ' Worked trace: "Â & Co" becomes "Â &amp; Co" after the '&' step, then
                        ' "&#194; &amp; Co" here. The later checks find none of their letters and
                        ' leave it unchanged.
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
                        ' String.Replace with two strings compares ordinally and is
                        ' case-sensitive, so each lower-case letter needs its own check after the
                        ' upper-case ones.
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
                ' Any exception while building the request or inside Response_TallyRequest goes to
                ' the catch at the end of this block. That catch ends the whole method, not only
                ' this ledger.
                Try
                    ' The two request shapes differ only in their static variables. The gateway
                    ' option sends no dates; the custom option adds SVFROMDATE and SVTODATE taken
                    ' from the two date pickers.
                    If Rb_TallyGateway.Checked Then
                        ' CHILDOF carries the escaped ledger name inside double quotes. The parser
                        ' below reads DATE, VOUCHERTYPENAME, VOUCHERNUMBER, ISOPTIONAL, PARTYNAME,
                        ' NARRATION and three kinds of entry list from each VOUCHER element of the
                        ' reply.
                        RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Collection</TYPE>" & "<ID>Vouchers of Party</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & "<TYPE>VOUCHERS:LEDGER</TYPE>" & "<CHILDOF>""" & Ledger & """</CHILDOF>" & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & "</COLLECTION>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                    ElseIf Rb_Custom.Checked Then
                        ' Dates are built from Day, Month and Year with no zero padding. Example:
                        ' a start of 5 April 2023 is sent as "5/4/2023" inside double quotes, in
                        ' day/month/year order.
                        RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Collection</TYPE>" & "<ID>Vouchers of Party</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" & "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & "<TYPE>VOUCHERS:LEDGER</TYPE>" & "<CHILDOF>""" & Ledger & """</CHILDOF>" & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" & "</COLLECTION>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                    End If
                    responseFromServer = Nothing
                    ' No argument is passed. RequestXML, filled just above, is the shared field
                    ' that holds this ledger's request, so it must be set before this call.
                    responseFromServer = Response_TallyRequest()

                    Try
                        If Ledger.Contains("&#194;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#264;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#202;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#284;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#292;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#206;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#308;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#212;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#348;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#219;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Û")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#372;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#374;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7824;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#226;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "â")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#265;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#234;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ê")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#285;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#293;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#238;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "î")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#309;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#244;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ô")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#349;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#251;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "û")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#373;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#375;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try
                        ElseIf Ledger.Contains("&#7825;") Then
                            Try
                                responseFromServer = responseFromServer.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseFromServer = responseFromServer.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try
                        Else
                            responseFromServer = responseFromServer.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace takes no arguments, and any error it raises is swallowed, so
                        ' the ledger goes on to parsing.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failed request stops the whole run. Ledgers not yet requested are skipped,
                    ' no sheet is created, and rows already in the grid are not exported.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
                Try
                    ' Called again after the request block, and any error is again ignored.
                    HttpReplace()
                Catch ex As Exception
                End Try
                Call EndProgressBar()
                ' Ledger holds the escaped form at this point, so a name containing '&' is shown
                ' with '&amp;'.
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB an empty string equals Nothing, so both an empty and a null response skip
                ' this ledger here. Rows already added for earlier ledgers are kept.
                If responseFromServer = Nothing Then
                    ' The progress display is closed again before moving to the next ticked
                    ' ledger.
                    Call EndProgressBar()
                    Continue For
                End If
                Try
                    Dim str As String = responseFromServer
                    ' Encoded CR/LF and '&quot;' references are stripped from the raw text before
                    ' parsing. Narrations therefore come out on one line, and quote characters
                    ' inside values disappear.
                    Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' Example: 'Paid&#13;&#10;by cheque &quot;12&quot;' becomes 'Paidby cheque
                    ' 12'. No space is put in where a line break was removed, so the words on
                    ' either side join.
                    Dim result As String = regex.Replace(str, "")

                    responseFromServer = result
                Catch ex As Exception

                End Try
                Try

                    ' Character code 5 becomes a space. XML 1.0 does not allow that control
                    ' character in a document, so Load would reject the text if it were kept.
                    responseFromServer = responseFromServer.Replace(ChrW(5), " ")

                Catch ex As Exception

                End Try
                ' Any error in this block that no inner catch handles ends this ledger's remaining
                ' vouchers and shows the message below. The loop then goes on to the next ledger,
                ' and rows already added stay.
                Try
                    Dim xml As New XmlDocument
                    Try
                        ' A parse failure raises an exception and hands the text to the fallback
                        ' below.
                        xml.Load(New IO.StringReader(responseFromServer))

                    Catch ex As Exception
                        ' If the string does not parse, the text goes to GetNewXMLFile and the
                        ' document is loaded from test_Db.XML in the T_CAAT folder instead. If
                        ' that load fails too, the catch at the end of this ledger skips the
                        ' ledger with a message. The file is deleted once the sheet is built.
                        Call GetNewXMLFile(responseFromServer)
                        ' The same path is built again near the end of this method, where the file
                        ' is deleted after the sheet is made.
                        xml.Load(pfFolderPath & "\WINCER\" & "T_CAAT" & "\" & "test_Db.XML")
                    End Try


                    Dim list As XmlNodeList
                    ' Counts the entries already placed for the current voucher across all three
                    ' entry lists. It is reset to zero for each voucher.
                    Dim Rows As Integer


                    ' Only VOUCHER elements at this absolute path are read. A reply with none of
                    ' them adds no rows for this ledger.
                    list = xml.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    ' Each voucher adds one grid row at once. Its first accounting entry fills
                    ' that row, and every further entry adds a row of its own that repeats the
                    ' voucher's date, type, number and party.
                    For Each node As XmlNode In list
                        ' Any field missing from the voucher keeps these defaults. The text ones
                        ' stay empty, the narration and display date stay Nothing, and OPTIONAL_
                        ' stays "NO".
                        Dim Dt As String = ""
                        Dim Vch_Type As String = ""
                        Dim Vch_No As String = ""
                        Dim Vch_LedName As String = ""
                        Dim Vch_Narr As String = Nothing
                        Dim Ent_Dt As String = Nothing
                        Dim OPTIONAL_ As String = "NO"
                        ' The name list and its count are rebuilt for each voucher, so they
                        ' describe only the current voucher's entries.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0
                        ' SelectSingleNode returns Nothing for a missing element, so .InnerText
                        ' throws and the rest of this block is skipped. Example: with no
                        ' VOUCHERNUMBER element, ISOPTIONAL is never read and the number stays "".
                        Try
                            Dt = node.SelectSingleNode("DATE").InnerText
                            Vch_Type = node.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                ' Attendance vouchers add no row and no entries. If
                                ' VOUCHERTYPENAME is missing, the read above throws before this
                                ' check, and the voucher is kept.
                                If Vch_Type = "Attendance" Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try

                            Vch_No = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            OPTIONAL_ = node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' Both sides are lower-cased, so "Yes", "YES" and "yes" all match.
                            ' Example: number 42 marked optional is shown as "(Optional) 42".
                            If (LCase(OPTIONAL_) = LCase("Yes")) Then
                                Vch_No = "(Optional) " & Vch_No
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' Read in its own Try, so a voucher without PARTYNAME still keeps its
                            ' date, type and number.
                            Vch_LedName = node.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try


                        Try
                            Vch_Narr = node.SelectSingleNode("NARRATION").InnerText
                            ' Removes any encoded line break still present after the text-level
                            ' clean-up, so a narration stays on one line.
                            Vch_Narr = Vch_Narr.Replace("&#13;&#10;", "")
                        Catch ex As Exception

                        End Try

                        Try
                            ' DATE is expected as yyyyMMdd. Example: "20230415" gives day "15",
                            ' month digits "04" and year "2023", and Ent_Dt becomes "15 " &
                            ' getMonthName("04") & " 2023". The CDate result is overwritten at
                            ' once, and its catch builds the same text, so the display format is
                            ' the same either way. A non-empty DATE shorter than eight characters
                            ' makes Substring throw in the catch as well. That error reaches the
                            ' ledger-level message and ends the ledger's remaining vouchers.
                            If (Dt IsNot Nothing AndAlso Dt <> "") Then
                                Ent_Dt = CDate(Dt.Substring(6, 2) & "/" & Dt.Substring(4, 2) & "/" & Dt.Substring(0, 4))
                                Ent_Dt = Dt.Substring(6, 2) & " " & getMonthName(Dt.Substring(4, 2)) & " " & Dt.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            Ent_Dt = Dt.Substring(6, 2) & " " & getMonthName(Dt.Substring(4, 2)) & " " & Dt.Substring(0, 4)

                        End Try
                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 8 before each Rows.Add makes sure the cells
                            ' indexed 0 to 7 exist. When the grid already has eight columns,
                            ' nothing changes.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception

                        End Try
                        ' In the exported sheet, cells 0 to 7 map to columns A to H in order.
                        ' Date, type, number, party and narration go to A, C, D, G and H; the
                        ' entry's ledger name goes to B; the amounts go to E and F.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ent_Dt
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Type
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_No
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Vch_LedName
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = Vch_Narr
                        '-----------------------------------------------------------------------------------------------------------------------------
                        Dim Lst_5 As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        Rows = 0
                        For Each Node_5 As XmlNode In Lst_5
                            ' The first entry of a voucher, from any of the three lists, fills the
                            ' row added above. Every later entry gets a new row.
                            If Rows = 0 Then
                                Dim Dbt_Ldgname As String = ""
                                Dim Ldgname_Dbt_Cr As String = ""
                                Try
                                    Dbt_Ldgname = Node_5.SelectSingleNode("LEDGERNAME").InnerText
                                    ' Each ledger name is appended with " , " after it. Example:
                                    ' two entries "Purchases" and "Cash" give "Purchases , Cash ,
                                    ' " and a count of 2.
                                    LedgerNameContainsGST = LedgerNameContainsGST & Dbt_Ldgname & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    ' If LEDGERNAME is missing, the read throws before AMOUNT is
                                    ' taken. The name and amount then stay empty, and the row gets
                                    ' an empty ledger cell and an empty amount in cell 5.
                                    Ldgname_Dbt_Cr = Node_5.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Dbt_Ldgname
                                ' A minus anywhere in the amount sends it to cell 4 (column E),
                                ' and all others go to cell 5 (column F). Example: "-1500.00"
                                ' gives "1500.00" in cell 4, while "2000.00" goes to cell 5
                                ' unchanged.
                                If Ldgname_Dbt_Cr.Contains("-") Then
                                    If Ldgname_Dbt_Cr.Contains("=") Then
                                        ' For an amount holding '=', only the text between the
                                        ' first and second '=' is kept. Example: "10 X = -₹
                                        ' 1500.00" leaves " -₹ 1500.00" after the split, and the
                                        ' clean-up after the ledger loop reduces it to "1500.00".
                                        Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ans(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ldgname_Dbt_Cr.Replace("-", "")
                                    End If
                                Else
                                    If Ldgname_Dbt_Cr.Contains("=") Then
                                        Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                        ' Same split for a positive amount. Example: "10 X = ₹
                                        ' 2000.00" leaves " ₹ 2000.00", which becomes "2000.00"
                                        ' here.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ans(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ldgname_Dbt_Cr
                                    End If
                                End If
                            Else
                                ' Later entries of the same voucher add a fresh row and copy the
                                ' voucher's date, type, number and party into it. The narration
                                ' cell of these rows is left empty.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ent_Dt
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Type
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_No
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Vch_LedName
                                Dim Dbt_Ldgname As String = ""
                                Dim Ldgname_Dbt_Cr As String = ""
                                ' Reading and the sign split are the same as in the first-entry
                                ' branch.
                                Try
                                    Dbt_Ldgname = Node_5.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgerNameContainsGST = LedgerNameContainsGST & Dbt_Ldgname & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                    Ldgname_Dbt_Cr = Node_5.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Dbt_Ldgname
                                If Ldgname_Dbt_Cr.Contains("-") Then
                                    If Ldgname_Dbt_Cr.Contains("=") Then
                                        Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ans(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ldgname_Dbt_Cr.Replace("-", "")
                                    End If
                                Else
                                    If Ldgname_Dbt_Cr.Contains("=") Then
                                        Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ans(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ldgname_Dbt_Cr
                                    End If
                                End If
                            End If
                            ' Counted even when the entry's fields were missing, so a later entry
                            ' still gets its own row.
                            Rows = Rows + 1
                        Next
                        '-----------------------------------------------------------------------------------------------------------------------------
                        Try
                            ' Rows is not reset here, so entries from this list only fill the
                            ' voucher row when the first list was empty. Example: 2 LEDGERENTRIES
                            ' plus 3 ALLLEDGERENTRIES give 5 rows for the voucher; 0 plus 3 give
                            ' 3.
                            Lst_5 = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each Node_5 As XmlNode In Lst_5
                                If Rows = 0 Then
                                    Dim Dbt_Ldgname As String = ""
                                    Dim Ldgname_Dbt_Cr As String = ""
                                    Try
                                        Dbt_Ldgname = Node_5.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & Dbt_Ldgname & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        Ldgname_Dbt_Cr = Node_5.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Dbt_Ldgname
                                    If Ldgname_Dbt_Cr.Contains("-") Then
                                        If Ldgname_Dbt_Cr.Contains("=") Then
                                            Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ans(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ldgname_Dbt_Cr.Replace("-", "")
                                        End If
                                    Else
                                        If Ldgname_Dbt_Cr.Contains("=") Then
                                            Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ans(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ldgname_Dbt_Cr
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ent_Dt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_No
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Vch_LedName
                                    Dim Dbt_Ldgname As String = ""
                                    Dim Ldgname_Dbt_Cr As String = ""
                                    Try
                                        Dbt_Ldgname = Node_5.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & Dbt_Ldgname & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        Ldgname_Dbt_Cr = Node_5.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Dbt_Ldgname
                                    If Ldgname_Dbt_Cr.Contains("-") Then
                                        If Ldgname_Dbt_Cr.Contains("=") Then
                                            Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ans(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ldgname_Dbt_Cr.Replace("-", "")
                                        End If
                                    Else
                                        If Ldgname_Dbt_Cr.Contains("=") Then
                                            Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ans(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ldgname_Dbt_Cr
                                        End If
                                    End If
                                End If
                                Rows = Rows + 1
                            Next
                        Catch ex As Exception

                        End Try
                        Try
                            ' Accounting allocations nested under inventory entries are read with
                            ' the same first-row rule. Any error here is swallowed and ends only
                            ' this list for this voucher.
                            Dim Lst_9 As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each Node_9 As XmlNode In Lst_9
                                If Rows = 0 Then
                                    Dim Dbt_Ldgname As String = ""
                                    Dim Ldgname_Dbt_Cr As String = ""
                                    Try
                                        Dbt_Ldgname = Node_9.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & Dbt_Ldgname & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        Ldgname_Dbt_Cr = Node_9.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Dbt_Ldgname
                                    If Ldgname_Dbt_Cr.Contains("-") Then
                                        If Ldgname_Dbt_Cr.Contains("=") Then
                                            Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ans(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ldgname_Dbt_Cr.Replace("-", "")
                                        End If
                                    Else
                                        If Ldgname_Dbt_Cr.Contains("=") Then
                                            Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ans(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ldgname_Dbt_Cr
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ent_Dt
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = Vch_Type
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = Vch_No
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = Vch_LedName
                                    Dim Dbt_Ldgname As String = ""
                                    Dim Ldgname_Dbt_Cr As String = ""
                                    Try
                                        Dbt_Ldgname = Node_9.SelectSingleNode("LEDGERNAME").InnerText
                                        LedgerNameContainsGST = LedgerNameContainsGST & Dbt_Ldgname & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1
                                        Ldgname_Dbt_Cr = Node_9.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = Dbt_Ldgname
                                    If Ldgname_Dbt_Cr.Contains("-") Then
                                        If Ldgname_Dbt_Cr.Contains("=") Then
                                            Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ans(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ldgname_Dbt_Cr.Replace("-", "")
                                        End If
                                    Else
                                        If Ldgname_Dbt_Cr.Contains("=") Then
                                            Dim Ans() = Ldgname_Dbt_Cr.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ans(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ldgname_Dbt_Cr
                                        End If
                                    End If
                                End If
                                Rows = Rows + 1
                            Next
                        Catch ex As Exception

                        End Try
                    Next

                Catch ex As Exception
                    ' Ledger is in its escaped form here, so a name with '&' is shown with
                    ' "&amp;".
                    MessageBox.Show("Could not read all transactions of " & Ledger & ": " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next

            ' Runs once over the whole grid after every ledger is read, so amounts from all
            ' ledgers are cleaned the same way. An error anywhere stops the clean-up for all rows
            ' after it.
            Try
                For Row As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(Row).Cells(4).Value IsNot Nothing Then
                        ' Example: a cell holding " -₹ 1,500.00" loses its minus here and then
                        ' every character other than digits and '.', ending as "1500.00".
                        DGV_DisplayExt.Rows(Row).Cells(4).Value = DGV_DisplayExt.Rows(Row).Cells(4).Value.ToString.Replace("-", "")
                        Dim st As String = DGV_DisplayExt.Rows(Row).Cells(4).Value
                        If Not st = Nothing Then
                            ' The enumerator is taken from the string held in st when the loop
                            ' starts, so reassigning st inside the loop does not change which
                            ' characters are visited. Each Replace removes every copy of a
                            ' character, so repeats of a removed character change nothing.
                            For Each s As Char In st
                                Select Case s
                                    ' Only digits and '.' are kept. Minus signs, commas, spaces
                                    ' and currency symbols are all removed.
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        Exit Select

                                    Case Else
                                        st = st.Replace(s, String.Empty)
                                End Select
                            Next
                        End If
                        ' The cleaned value is written back as a string, and the clipboard paste
                        ' below sends it to the sheet as text.
                        DGV_DisplayExt.Rows(Row).Cells(4).Value = st
                    End If
                    If DGV_DisplayExt.Rows(Row).Cells(5).Value IsNot Nothing Then
                        ' Column F gets no separate '-' step, because the character loop already
                        ' removes any minus.
                        Dim st As String = DGV_DisplayExt.Rows(Row).Cells(5).Value
                        If Not st = Nothing Then
                            For Each s As Char In st
                                Select Case s
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        Exit Select

                                    Case Else
                                        st = st.Replace(s, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(Row).Cells(5).Value = st
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Right-aligns the two amount columns in the grid itself.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            GFName = "DayBook_Extract"
            ' With no rows, a sheet holding only "No Records Found" in bold at A1 is created.
            If DGV_DisplayExt.RowCount = 0 Then
                Call EndProgressBar()
                ' Worksheets.Add with After set to the active sheet puts the new sheet after it
                ' and makes it active. Every ActiveSheet reference below then means the new sheet.
                Dim mysheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "Advances4Suppliers"
                Try
                    ' The name comes from ListOfSheetNames. If that call or the rename throws, the
                    ' sheet keeps the name Excel gave it.
                    SheetFileName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
                ' Leaving here skips the formatting, the file deletion and the tidy-up steps that
                ' follow.
                Exit Sub
            End If
            '-----------------------------------------------------------------------------------------------
            Dim mysheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName1 As String = "Advances4Suppliers"
            Try
                SheetFileName = ListOfSheetNames(SheetName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 gets the grid's header texts in column order, so header and data columns line
            ' up from A.
            For col As Integer = 0 To DGV_DisplayExt.Columns.Count - 1 'Export Header Row
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_DisplayExt.Columns(col).HeaderText.ToString
            Next
            With Globals.ThisAddIn.Application.ActiveSheet
                .Range("A1").EntireRow.Font.Bold = True
            End With
            ' SelectAll plus GetClipboardContent give the rows as tab-separated text without
            ' headers. Clipboard.SetText replaces whatever the user had on the clipboard.
            DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_DisplayExt.SelectAll()
            Dim copyText As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(copyText, System.Windows.Forms.TextDataFormat.UnicodeText)
            ' Data starts at A3, leaving row 2 blank between the headers and the values. Example:
            ' a grid of 12 rows fills sheet rows 3 to 14.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
            Globals.ThisAddIn.Application.ActiveSheet.Paste
            releaseObject1(mysheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With
            ' Overridden a little later, where column A is set to right alignment.
            With Globals.ThisAddIn.Application.ActiveSheet.Columns("A")
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With

            ' Selecting row 2 before FreezePanes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            With Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow
                .FreezePanes = True
            End With

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Row 1 is centred and bold.
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim Row1 As Integer
            ' Widths are checked across the used columns starting at A. Any column autofitted
            ' wider than 80 is capped at 80 and wrapped, so a column fitted to 120 ends at 80 with
            ' wrapped text.
            For Row1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Row1 + 1).entireColumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Row1 + 1).entireColumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Row1 + 1).select
            Next
            ' Final alignment: date and number columns (A, D) and the amount columns (E, F) to the
            ' right, and the text columns B, C, G and H to the left.
            Try
                Globals.ThisAddIn.Application.Cells(1, 1).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 2).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 3).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select()

                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Columns E and F are the two amount columns and get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Call EndProgressBar()
            Try
                ' Deletes the fallback file written when the reply did not parse. If it was never
                ' written, Exists is false and nothing happens; a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\" & "T_CAAT" & "\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\" & "T_CAAT" & "\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Call FreezeHeaderRow()
            Try
                Call HormoniseColName()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Only an error in the main block reaches here. The steps after it run whether or not
            ' it failed, but not after the early Exit Sub paths.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Try
            ' Runs after the main block whether it finished or failed. Errors are swallowed.
            EmpRow()
        Catch ex As Exception
        End Try

        Try
            ' Column H holds the narrations. It gets a fixed width of 50 and wrapping, so long
            ' texts grow downward rather than sideways.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 50
            With Globals.ThisAddIn.Application.Selection
                .WrapText = True
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Calling AutoFilter without arguments on A1 switches the filter on or off for the
            ' range around that cell.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try

        Try
            ' Called with no arguments, and any error is ignored, so the tidy-up steps below still
            ' run.
            CheckRecordsAvailableOrNot()
        Catch ex As Exception
        End Try
        Call EndProgressBar()
        Try
            ' Alerts are switched off so deleting the sheet asks no confirmation. A sheet named
            ' "Sheet1" is removed only when it holds nothing. If there is none, the error is
            ' swallowed.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.Sheets("Sheet1").UsedRange) = 0 Then
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
            End If
        Catch ex As Exception
        End Try

        ' Runs last, so row 1 ends centred and bold whatever the earlier calls changed.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
            .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            .cells(1, 1).EntireRow.font.bold = True
        End With
    End Sub

#End Region

End Class
