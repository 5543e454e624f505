' Builds an export request for each ledger checked in Chk_SelectLedger and sends it through
' Response_TallyRequest. It then repairs accented letters and encoded line breaks in the reply and
' turns each VOUCHER node into grid rows in DGV_DisplayExt, one row per ledger entry. For each
' voucher, the joined ledger names decide whether its rows keep their voucher number. The grid is
' copied through the clipboard onto a new Excel sheet and formatted, and then every row with a
' blank number is deleted. RequestXML, Ledger and the LedgerNameContainsGST pair are shared fields
' that carry data from one step to the next.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.Runtime.InteropServices.Marshal
Imports WINCER_PF

Partial Public Class Frm_LedgerScrutiny_2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists every ledger entry of the checked expense ledgers' vouchers and keeps only the vouchers
    ''' that also post to a ledger whose name contains TDS; the others are blanked and dropped.
    ''' </summary>
    Private Sub VouchersInLedgers_ExpVchWithTDS()

        ' The status text appears before any work starts, so the user sees something while the
        ' server call and parsing run. The same processThread is used again for each ledger
        ' further down, showing that ledger's name.
        processThread.Show("Extracting the Results...Please wait...")

        ' Turning off screen updating stops Excel redrawing while rows are pasted and formatted.
        ' Turning off DisplayAlerts keeps confirmation prompts, such as the one for deleting
        ' Sheet1 at the end, from halting the run.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' The progress bar is started once here, but EndProgressBar is called at several
            ' points, including once per ledger after its reply arrives.
            StartProgressBar1()

            Dim responseStr As String = Nothing

            ' RequestXML is cleared once, not for each ledger. If neither Rb_TallyGateway nor
            ' Rb_Custom is checked, no branch below assigns it, so it stays Nothing for every
            ' ledger.
            RequestXML = Nothing

            ' Each checked ledger name is requested and parsed on its own. This method never
            ' clears DGV_DisplayExt, so rows from all checked ledgers collect in one grid and go
            ' to one sheet together.
            For Each itm In Chk_SelectLedger.CheckedItems

                ' Ledger is a shared field. The escaped form built here goes into the request XML,
                ' is tested again after the reply to pick the repair letter, and is shown in the
                ' status text.
                Ledger = itm.ToString

                ' The ampersand has to be escaped first. Every replacement below inserts a numeric
                ' reference that begins with '&', and running this step later would turn those
                ' into '&amp;#...' and break them.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Double quotes are dropped rather than escaped, because the name is wrapped in
                ' quote marks inside the CHILDOF element and an inner quote would end it early. A
                ' name that really contains quotes is therefore requested without them.
                If Ledger.Contains("""") Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' Each accented capital and small letter in this chain becomes its decimal XML
                ' character reference, so the request text carries only plain characters. For
                ' example, a ledger named 'Rôle' is sent as 'R&#244;le'. Every test in the chain
                ' runs, so a name with several different accents gets all of them converted.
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

                ' If building or sending the request fails, control goes to the Catch further
                ' down, which ends the whole method. Failures in the character repair and in
                ' HttpReplace are instead swallowed by their own inner handlers.
                Try

                    ' The two request variants differ only in the period. The gateway variant
                    ' sends no SVFROMDATE or SVTODATE, while the custom variant sends the values
                    ' of the two date pickers.
                    If Rb_TallyGateway.Checked = True Then

                        ' The envelope asks for a collection of type VOUCHERS:LEDGER, limited by
                        ' CHILDOF to the escaped ledger name, with EXPLODEFLAG on and XML as the
                        ' export format. The FETCH list names voucher fields such as DATE,
                        ' PARTYNAME, NARRATION and ALLLEDGERENTRIES.LIST.
                        RequestXML = "<ENVELOPE>" _
                                       + "<HEADER>" _
                                       + "<VERSION>1</VERSION>" _
                                       + "<TALLYREQUEST>Export</TALLYREQUEST>" _
                                       + "<TYPE>Collection</TYPE>" _
                                       + "<ID>Vouchers of Party</ID>" _
                                       + "</HEADER>" _
                                       + "<BODY>" _
                                       + "<DESC>" _
                                       + "<STATICVARIABLES>" _
                                       + "<EXPLODEFLAG>Yes</EXPLODEFLAG>" _
                                       + "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                                       + "</STATICVARIABLES>" _
                                       + "<TDL>" _
                                       + "<TDLMESSAGE>" _
                                       + "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" _
                                       + "<TYPE>VOUCHERS:LEDGER</TYPE>" _
                                       + "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" _
                                       + "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" _
                                       + "</COLLECTION>" _
                                       + "</TDLMESSAGE>" _
                                       + "</TDL>" _
                                       + "</DESC>" _
                                       + "</BODY>" _
                                       + "</ENVELOPE>"

                    ElseIf Rb_Custom.Checked = True Then

                        ' The dates are written as day/month/year with no zero padding and wrapped
                        ' in quote marks. For example, day 5 of month 4 gives "5/4/" followed by
                        ' the four-digit year. Dtp_StartDate_Ext gives the start and
                        ' Dtp_EndDate_Ext gives the end.
                        RequestXML = "<ENVELOPE>" _
                                       + "<HEADER>" _
                                       + "<VERSION>1</VERSION>" _
                                       + "<TALLYREQUEST>Export</TALLYREQUEST>" _
                                       + "<TYPE>Collection</TYPE>" _
                                       + "<ID>Vouchers of Party</ID>" _
                                       + "</HEADER>" _
                                       + "<BODY>" _
                                       + "<DESC>" _
                                       + "<STATICVARIABLES>" _
                                       + "<EXPLODEFLAG>Yes</EXPLODEFLAG>" _
                                       + "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                                       + "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & Chr(34) & "</SVFROMDATE>" _
                                       + "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & Chr(34) & "</SVTODATE>" _
                                       + "</STATICVARIABLES>" _
                                       + "<TDL>" _
                                       + "<TDLMESSAGE>" _
                                       + "<COLLECTION NAME=" & Chr(34) & "Vouchers of Party" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & ">" _
                                       + "<TYPE>VOUCHERS:LEDGER</TYPE>" _
                                       + "<CHILDOF>" & Chr(34) & Ledger & Chr(34) & "</CHILDOF>" _
                                       + "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" _
                                       + "</COLLECTION>" _
                                       + "</TDLMESSAGE>" _
                                       + "</TDL>" _
                                       + "</DESC>" _
                                       + "</BODY>" _
                                       + "</ENVELOPE>"

                    End If

                    responseStr = Nothing
                    ' Response_TallyRequest is called with no arguments, so RequestXML must be
                    ' fully built before this line. An exception here goes to the Catch below,
                    ' which ends the whole method. An empty or Nothing result instead skips only
                    ' this ledger further down.
                    responseStr = Response_TallyRequest()

                    ' When Ledger holds a character reference, every '?' and every U+FFFD
                    ' character anywhere in the reply becomes the matching letter. The references
                    ' are checked in the same order as the escaping chain, and only the first
                    ' match is used. For example, with Ledger 'R&#244;le', a reply containing
                    ' 'R?le' becomes 'Rôle'; a name with two different accents only gets the
                    ' earlier one in the chain.
                    Try

                        If Ledger.Contains("&#194;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Â")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#264;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ĉ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#202;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ê")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#284;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ĝ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#292;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ĥ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#206;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Î")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#308;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ĵ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#212;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ô")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#348;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ŝ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#219;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Û")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#372;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ŵ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#374;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ŷ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#7824;") Then

                            Try
                                responseStr = responseStr.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "Ẑ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#226;") Then

                            Try
                                responseStr = responseStr.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "â")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#265;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ĉ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#234;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ê")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#285;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ĝ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#293;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ĥ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#238;") Then

                            Try
                                responseStr = responseStr.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "î")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#309;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ĵ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#244;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ô")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#349;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ŝ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#251;") Then

                            Try
                                responseStr = responseStr.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "û")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#373;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ŵ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#375;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ŷ")
                            Catch ex As Exception
                            End Try

                        ElseIf Ledger.Contains("&#7825;") Then

                            Try
                                responseStr = responseStr.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                responseStr = responseStr.Replace("�", "ẑ")
                            Catch ex As Exception
                            End Try

                        Else

                            ' When the name has no accented letter, every '?' is removed from the
                            ' reply instead of replaced, and U+FFFD characters are left as they
                            ' are.
                            responseStr = responseStr.Replace("?", "")

                        End If

                    Catch ex As Exception
                    End Try

                    ' HttpReplace runs here inside the request Try and again just after it. Any
                    ' exception from either call is ignored.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception

                    EndProgressBar()

                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Exit Sub

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                ' The progress bar is ended once the reply is in hand, so parsing this ledger runs
                ' with only the status text showing.
                EndProgressBar()

                ' The status line shows the ledger in its escaped form, so a name with an
                ' ampersand shows '&amp;' here.
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                ' In Visual Basic, a String compared to Nothing with = is also equal when it is
                ' empty. So both a Nothing reply and an empty reply skip this ledger.
                If responseStr = Nothing Then
                    EndProgressBar()
                    Continue For
                End If

                ' Encoded line breaks and &quot; references are stripped from the raw text before
                ' parsing, so names and narrations come out on one line and without quote marks.
                ' The CR LF pair comes first in the pattern, so it is removed as a single match.
                Try
                    Dim sourceString As String = responseStr
                    Dim CleanPattern = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim OutputString As String = CleanPattern.Replace(sourceString, "")
                    responseStr = OutputString
                Catch ex As Exception
                End Try

                ' Character code 5 is swapped for a space before loading. XML 1.0 does not allow
                ' that control character in text, so XmlDocument would reject the string if it
                ' were left in.
                Try
                    responseStr = responseStr.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                ' Any failure inside this Try, from loading the XML to reading a voucher, silently
                ' abandons the rest of this ledger and moves to the next checked ledger. Rows
                ' already added stay in the grid.
                Try

                    Dim doc As New XmlDocument

                    Try
                        doc.Load(New StringReader(responseStr))
                    Catch ex As Exception

                        ' If the string does not parse, GetNewXMLFile is given the reply and the
                        ' document is then loaded from test_Db.XML under
                        ' pfFolderPath\WINCER\T_CAAT. That file is deleted near the end of the
                        ' export. If this second load also fails, the exception reaches the Try
                        ' above and the ledger is skipped.
                        GetNewXMLFile(responseStr)

                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                    End Try

                    ' Only VOUCHER nodes directly under ENVELOPE/BODY/DATA/COLLECTION are read. A
                    ' reply of any other shape gives an empty list and adds no rows.
                    Dim _nodelist As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each _node As XmlNode In _nodelist

                        ' These values are declared inside the voucher loop, so a field missing
                        ' from one voucher never carries over the previous voucher's value.
                        ' VchNarration and the formatted date start as Nothing and stay that way
                        ' when their source is absent.
                        Dim DateOfVch As String = ""
                        Dim VchType As String = ""
                        Dim VchNumber As String = ""
                        Dim PartyLedName As String = ""
                        Dim VchNarration As String = Nothing
                        Dim DateOfVch_formatted As String = Nothing
                        Dim isOptional As String = "NO"

                        ' The joined ledger names and their count are shared fields, reset for
                        ' each voucher. The TDS test further down must see only this voucher's
                        ' entries.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0

                        ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL are read in one Try,
                        ' so a missing node stops all the reads after it. For example, without
                        ' VOUCHERTYPENAME the number stays empty. The voucher still gets its rows
                        ' either way.
                        Try
                            DateOfVch = _node.SelectSingleNode("DATE").InnerText
                            VchType = _node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Continue For here continues the innermost loop, which is the
                                ' voucher loop. So Attendance vouchers add no row at all, and the
                                ' surrounding Try does not interfere with that.
                                If VchType = "Attendance" Then Continue For
                            Catch ex As Exception
                            End Try

                            VchNumber = _node.SelectSingleNode("VOUCHERNUMBER").InnerText

                            isOptional = _node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The comparison ignores case. The '(Optional) ' prefix becomes part
                            ' of the number and is repeated in every row of the voucher.
                            If LCase(isOptional) = LCase("Yes") Then
                                VchNumber = "(Optional) " & VchNumber
                            End If

                        Catch ex As Exception
                        End Try

                        Try
                            ' PARTYNAME is read in its own Try, so a voucher without a party keeps
                            ' the fields already read above.
                            PartyLedName = _node.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            VchNarration = _node.SelectSingleNode("NARRATION").InnerText
                            VchNarration = VchNarration.Replace("&#13;&#10;", "")
                        Catch ex As Exception
                        End Try

                        ' DATE is taken as eight characters in year-month-day order. Characters
                        ' 7–8 become the day, 5–6 are passed to getMonthName, and 1–4 are the
                        ' year, all joined with spaces. CDate only checks that the pieces form a
                        ' date; its result is replaced by the text on the next line.
                        Try
                            If DateOfVch IsNot Nothing AndAlso DateOfVch <> "" Then
                                DateOfVch_formatted = CDate(DateOfVch.Substring(6, 2) & "/" & DateOfVch.Substring(4, 2) & "/" & DateOfVch.Substring(0, 4))

                                DateOfVch_formatted = DateOfVch.Substring(6, 2) & " " & getMonthName(DateOfVch.Substring(4, 2)) & " " & DateOfVch.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' When CDate rejects the pieces, the same day-month-year text is still
                            ' built. A non-empty DATE shorter than eight characters throws again
                            ' here, which ends parsing for the rest of this ledger.
                            DateOfVch_formatted = DateOfVch.Substring(6, 2) & " " & getMonthName(DateOfVch.Substring(4, 2)) & " " & DateOfVch.Substring(0, 4)
                        End Try

                        ' The grid's column count is set to 8 before each new row, because the row
                        ' writes go up to Cells(7). Any failure in setting it is ignored.
                        Try
                            DGV_DisplayExt.Refresh()
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try

                        ' Each voucher starts with one row holding the date (0), type (2), number
                        ' (3), party (6) and narration (7). The voucher's first ledger entry, from
                        ' whichever list yields one first, fills columns 1, 4 and 5 of this same
                        ' row.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateOfVch_formatted
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedName
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = VchNarration

                        ' Ledger entries come from three places in turn: LEDGERENTRIES.LIST, then
                        ' ALLLEDGERENTRIES.LIST, then ACCOUNTINGALLOCATIONS.LIST inside
                        ' ALLINVENTORYENTRIES.LIST. CountNodes is shared by all three, so only the
                        ' very first entry overall uses the voucher row and every other entry adds
                        ' its own row. For example, two entries in the first list and one in the
                        ' second give three rows, and only the first carries the narration.
                        Dim _nodelist_LedEnt As XmlNodeList = _node.SelectNodes("LEDGERENTRIES.LIST")

                        Dim CountNodes As Integer = 0

                        For Each _node_LedEnt As XmlNode In _nodelist_LedEnt

                            If CountNodes = 0 Then

                                Dim LedName As String = ""
                                Dim Amt As String = ""

                                Try
                                    LedName = _node_LedEnt.SelectSingleNode("LEDGERNAME").InnerText

                                    ' Each entry's name is appended with ' , ' and counted as soon
                                    ' as it is read, before AMOUNT. The count is used later to
                                    ' find how many rows at the bottom of the grid belong to this
                                    ' voucher.
                                    LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                    Amt = _node_LedEnt.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                ' The sign picks the column: an amount containing '-' goes to
                                ' column 4 with the sign removed, and any other amount goes to
                                ' column 5. A value containing '=' is split, and only the part
                                ' after the first '=' is kept. For example, '-1500.00' gives
                                ' '1500.00' in column 4. 'X = -₹ 800.00' splits into 'X ' and ' -₹
                                ' 800.00'; removing '-₹ ' leaves ' 800.00', and the digit filter
                                ' run after all ledgers clears the leading space.
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim StringArr() As String = Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = StringArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    If Amt.Contains("=") Then
                                        Dim StringArr() As String = Amt.Split("=")
                                        ' On this side, only ' ₹ ' with a space on each side is
                                        ' removed. Anything else that remains after the '=' is
                                        ' left for the later digit filter to strip.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = StringArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                    End If
                                End If

                            Else

                                ' Every entry after the first gets a new row that repeats the
                                ' date, type, number and party but leaves the narration empty.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 8
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateOfVch_formatted
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedName

                                Dim LedName As String = ""
                                Dim Amt As String = ""

                                Try
                                    LedName = _node_LedEnt.SelectSingleNode("LEDGERNAME").InnerText

                                    LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                    Amt = _node_LedEnt.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim StringArr() As String = Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = StringArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    If Amt.Contains("=") Then
                                        Dim StringArr() As String = Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = StringArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                    End If
                                End If

                            End If
                            ' CountNodes grows for every entry, whether or not its name was read,
                            ' so the first-entry rule holds across all three lists.
                            CountNodes = CountNodes + 1
                        Next

                        Try
                            ' This applies the same first-row-or-new-row logic to
                            ' ALLLEDGERENTRIES.LIST. Because CountNodes is not reset, this list
                            ' fills the voucher row only when LEDGERENTRIES.LIST had no entries.
                            Dim _nodelist_LedEnt_2 As XmlNodeList = _node.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each _node_LedEnt_2 As XmlNode In _nodelist_LedEnt_2

                                If CountNodes = 0 Then

                                    Dim LedName As String = ""
                                    Dim Amt As String = ""

                                    Try
                                        LedName = _node_LedEnt_2.SelectSingleNode("LEDGERNAME").InnerText

                                        LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                        Amt = _node_LedEnt_2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim StringArr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = StringArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim StringArr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = StringArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                        End If
                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateOfVch_formatted
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedName

                                    Dim LedName As String = ""
                                    Dim Amt As String = ""

                                    Try
                                        LedName = _node_LedEnt_2.SelectSingleNode("LEDGERNAME").InnerText

                                        LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                        Amt = _node_LedEnt_2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim StringArr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = StringArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim StringArr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = StringArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                        End If
                                    End If

                                End If
                                CountNodes = CountNodes + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' Accounting allocations of inventory entries are read last, with the
                            ' same logic. They fill the voucher row only when neither earlier list
                            ' had an entry.
                            Dim _nodelist_LedEnt_3 As XmlNodeList = _node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each _node_LedEnt_3 As XmlNode In _nodelist_LedEnt_3

                                If CountNodes = 0 Then

                                    Dim LedName As String = ""
                                    Dim Amt As String = ""

                                    Try
                                        LedName = _node_LedEnt_3.SelectSingleNode("LEDGERNAME").InnerText

                                        LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                        Amt = _node_LedEnt_3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim StringArr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = StringArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim StringArr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = StringArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                        End If
                                    End If

                                Else

                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 8
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateOfVch_formatted
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedName

                                    Dim LedName As String = ""
                                    Dim Amt As String = ""

                                    Try
                                        LedName = _node_LedEnt_3.SelectSingleNode("LEDGERNAME").InnerText

                                        LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                        LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                        Amt = _node_LedEnt_3.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim StringArr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = StringArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim StringArr() As String = Amt.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = StringArr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                        End If
                                    End If

                                End If
                                CountNodes = CountNodes + 1
                            Next
                        Catch ex As Exception
                        End Try

                        ' The voucher's joined ledger names are tested for 'TDS' regardless of
                        ' case; for example, 'TDS Payable , Rent , ' passes. When there is no
                        ' match, column 3 is blanked on the last LedgerNameContainsGST_Count rows,
                        ' which are this voucher's rows. With 10 grid rows and 3 names, indexes 9,
                        ' 8 and 7 lose their number. The worksheet step deletes rows with a blank
                        ' number later.
                        Try
                            If LedgerNameContainsGST.ToUpper().Contains("TDS") Then
                            Else
                                For j = 1 To LedgerNameContainsGST_Count
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - (j)).Cells(3).Value = ""
                                Next
                            End If
                        Catch ex As Exception
                        End Try

                    Next

                Catch ex As Exception
                End Try

            Next

            ' After all ledgers are loaded, both amount columns are reduced to digits and dots so
            ' Excel can read them as numbers. For example, ' 1,500.00' becomes '1500.00'. Commas,
            ' currency signs, spaces and letters are all removed.
            Try

                For index = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(index).Cells(4).Value IsNot Nothing Then
                        ' The minus sign is removed first; the character filter below would drop
                        ' it anyway.
                        DGV_DisplayExt.Rows(index).Cells(4).Value = DGV_DisplayExt.Rows(index).Cells(4).Value.ToString.Replace("-", "")

                        Dim original As String = DGV_DisplayExt.Rows(index).Cells(4).Value
                        ' Visual Basic treats an empty string as equal to Nothing here, so empty
                        ' cells skip the filter and are written back unchanged.
                        If original <> Nothing Then
                            ' For Each walks the string as it was read at the start. Each Replace
                            ' removes every copy of an unwanted character from the working copy,
                            ' so a repeat of that character later in the loop changes nothing.
                            For Each ch As Char In original
                                Select Case ch
                                    Case "0"c To "9"c, "."c
                                        Exit Select
                                    Case Else
                                        original = original.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_DisplayExt.Rows(index).Cells(4).Value = original
                    End If
                    If DGV_DisplayExt.Rows(index).Cells(5).Value IsNot Nothing Then

                        Dim original As String = DGV_DisplayExt.Rows(index).Cells(5).Value
                        If original <> Nothing Then
                            For Each ch As Char In original
                                Select Case ch
                                    Case "0"c To "9"c, "."c
                                        Exit Select
                                    Case Else
                                        original = original.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If
                        ' Column 5 goes through the same character filter, which also removes any
                        ' minus sign it contains.
                        DGV_DisplayExt.Rows(index).Cells(5).Value = original
                    End If

                Next

            Catch ex As Exception
            End Try

            ' Right alignment is set on the grid's two amount columns. The worksheet columns E and
            ' F get their own formatting after the paste.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            GFName = "DayBook_Extract"

            ' When the grid has no rows, a sheet saying 'No Records Found' is added and the method
            ' returns at once. This skips every step after the outer Try, including the
            ' blank-number deletion and the removal of Sheet1.
            If DGV_DisplayExt.RowCount = 0 Then

                EndProgressBar()

                ' Worksheets.Add places the new sheet after the active one and makes it active,
                ' which is why the following lines can reach it through ActiveSheet.
                Dim NoRecSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim NoRecSheetName As String = "ExpVchWithTDS"
                Try
                    ' ListOfSheetNames is given the base name, and its result becomes the sheet
                    ' name. If the rename throws, the sheet keeps Excel's default name.
                    SheetFileName = ListOfSheetNames(NoRecSheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

                Exit Sub
            End If

            ' The output sheet is added after the active sheet and becomes active. Every later
            ' Excel call reaches it through ActiveSheet, so nothing may switch the active sheet in
            ' between.
            Dim ExpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim ExpSheetName As String = "ExpVchWithTDS"
            Try
                SheetFileName = ListOfSheetNames(ExpSheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Row 1 gets the grid's header texts in grid order. So sheet column A matches grid
            ' column 0, and sheet column D holds the voucher number.
            For j = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_DisplayExt.Columns(j).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The data reaches Excel through the Windows clipboard as tab-separated Unicode
                ' text without headers, which replaces whatever the user had on the clipboard. It
                ' is pasted at A3, leaving row 2 empty between the header and the data.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim dataObject As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataObject, TextDataFormat.UnicodeText)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
                Globals.ThisAddIn.Application.ActiveSheet.Paste
            End With

            ' releaseObject1 is given the worksheet reference held in xlWorkSheet. Everything
            ' after this uses ActiveSheet instead of that variable.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Each used column has already been auto-fitted. Any column wider than 80 is capped at
            ' 80 and set to wrap, so long names or narrations grow in height instead of width.
            For j As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select
            Next

            ' Alignment by sheet column: A (date) right; B and C (ledger, type) left; D to F
            ' (number and the two amounts) right; G and H (party, narration) left.
            Try
                Globals.ThisAddIn.Application.Cells(1, 1).EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 2).EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 3).EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception
            End Try

            ' Columns E and F, the two amount columns, get Excel's Comma style. It shows thousands
            ' separators for the cells Excel took as numbers when pasting the digit-only text.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            EndProgressBar()

            Try
                ' The test_Db.XML file read by the fallback load is removed once the sheet output
                ' has been written. Any failure to delete it is ignored.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            FreezeHeaderRow()

            Try
                HormoniseColName()
            Catch ex As Exception
            End Try

        Catch ex As Exception

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        End Try

        Try
            EmpRow()
        Catch ex As Exception
        End Try

        Try

            ' Column H, the narration, is fixed at 50 wide with wrapping, which overrides the
            ' 80-wide cap applied earlier.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 50

            With Globals.ThisAddIn.Application.Selection
                .WrapText = True 'Way to set true
                .Orientation = 0 'Orientation of Text
                .AddIndent = False ' Any indentation
                .IndentLevel = 0 ' If adding indentation, set level
                .ShrinkToFit = False ' To ensure the text fits a cell
                .ReadingOrder = Constants.xlContext 'Import if the alingment is left / right
                .MergeCells = False ' Check if there are merged cells
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' AutoFilter on A1 turns on filter buttons for the header region. The next block
            ' filters within that same range.
            Globals.ThisAddIn.Application.Selection.AutoFilter

        Catch ex As Exception
        End Try

        Try

            ' UsedRange starts at row 1 because of the header, so its row count is the last used
            ' row. Rows 2 to that row are selected, column D (field 4, the voucher number) is
            ' filtered for blanks, and the selection is deleted with the rest shifted up. With the
            ' filter on, only the visible rows are deleted: the empty row 2 and every row of
            ' vouchers that failed the TDS test. ShowAllData then clears the filter.
            Dim lrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lrow & "").Select
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & lrow & "").AutoFilter(Field:=4, Criteria1:="=")

            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
        End Try

        Try
            CheckRecordsAvailableOrNot()
        Catch ex As Exception
        End Try

        EndProgressBar()

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' A sheet named Sheet1 is removed if the workbook has one. DisplayAlerts is set off
            ' again so Excel does not ask for confirmation, and the error from a missing sheet is
            ' ignored.
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
        Catch ex As Exception
        End Try

        ' The header row is formatted again last, centered and bold, after the deletion and filter
        ' steps have run.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

    End Sub

End Class
