' Exports the vouchers of each ledger ticked in Chk_SelectLedger through an XML request and writes
' those whose ledger lines name IGST, CGST or SGST to a new Excel worksheet. For each ledger, the
' name is escaped into the form-level Ledger field, the request is built in RequestXML before
' Response_TallyRequest is called, and the repaired reply is parsed into DGV_DisplayExt rows, one
' per ledger line. Vouchers with none of those names keep their rows but lose their voucher
' number. After the loop, the grid is pasted into a new sheet through the clipboard and formatted,
' and rows with an empty voucher number are filtered and deleted.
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

    '-----------------------------------------------------------------------------------------------------------------------------------

    Private Sub VouchersInLedgers_ExpVchWithGST()

        processThread.Show("Extracting the Results...Please wait...")

        ' Both settings stay off through the ledger loop and the sheet building. They are turned
        ' back on only on the error exits: the connection-error exit restores ScreenUpdating, and
        ' the outer catch restores both.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The many inner Try blocks with empty catches let a bad field, a character replacement or
        ' a formatting call fail without stopping the run. Only errors from unguarded statements,
        ' such as adding the worksheet or writing the header cells, reach the outer catch of this
        ' block.
        Try
            'Progress Bar Start
            StartProgressBar1()

            ' Holds the raw reply of the current ledger. It is declared once outside the loop and
            ' cleared again just before each request is sent.
            Dim responseStr As String = Nothing

            ' RequestXML is a member rather than a local. It is cleared once here, and each loop
            ' pass reassigns it only when one of the two source options is checked.
            RequestXML = Nothing

            ' The ToString of each checked item is taken as the ledger name. With nothing checked,
            ' the body never runs and this call adds no rows to the grid.
            For Each itm In Chk_SelectLedger.CheckedItems

                ' Ledger is a member, not a local, so the messages shown later and the response
                ' checks all see the escaped form built below. After the loop, it still holds the
                ' last ledger's escaped name.
                Ledger = itm.ToString

                ' Ledger is placed inside the CHILDOF element of the request XML, so "&", "<" and
                ' ">" must be escaped. Each check below runs in turn, so every listed character
                ' found is converted.
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand is escaped before anything else. The later steps insert
                        ' "&lt;", "&gt;" and numeric references such as "&#194;", and running this
                        ' step first keeps their own "&" from being turned into "&amp;".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Worked example: the name A<B & C has already become A<B &amp; C after the step
                ' above, and leaves here as A&lt;B &amp; C.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                If Ledger.Contains("""") Then
                    Try
                        ' Ledger is sent wrapped in double quotes inside CHILDOF, so quotes in the
                        ' name are dropped rather than escaped. A name written A"B is therefore
                        ' requested as AB.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' From here on, each letter with a circumflex is swapped for its decimal numeric
                ' character reference, which is its Unicode code point: Â is U+00C2, so it becomes
                ' "&#194;". The response handling below searches Ledger for these references to
                ' learn which letter to restore.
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
                ' Ẑ lies outside Latin-1 at U+1E90, so its reference has four digits, 7824. Its
                ' lowercase partner further down becomes "&#7825;".
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                ' The thirteen uppercase letters above are followed by the same thirteen letters
                ' in lowercase, in the same order. The response checks after the request mirror
                ' this order.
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

                Try

                    ' The gateway option sends no SVFROMDATE or SVTODATE, while the custom option
                    ' adds both from the two date pickers. Apart from that, the two envelopes are
                    ' the same text.
                    If Rb_TallyGateway.Checked = True Then

                        ' The request is an Export of a collection named "Vouchers of Party" of
                        ' type VOUCHERS:LEDGER, limited by CHILDOF to the quoted ledger. It
                        ' fetches the fields listed in FETCH, with EXPLODEFLAG Yes and the XML
                        ' export format.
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

                        ' Dates are written day/month/year without zero padding and wrapped in
                        ' double quotes inside the element. Day 5 of month 4 is therefore sent as
                        ' "5/4/" followed by the four-digit year.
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

                    ' Response_TallyRequest is called with no argument, after RequestXML has been
                    ' filled for this ledger. Its return value replaces the cleared responseStr.
                    responseStr = Nothing
                    'Passing Request in a Tally Request Format
                    responseStr = Response_TallyRequest()

                    ' If responseStr is Nothing, the first Replace throws, and the empty catch of
                    ' this Try skips the whole repair. The blank check further down then skips the
                    ' ledger.
                    Try

                        ' Only the first matching branch runs, in the same order as the escaping
                        ' above, and it acts on the whole reply, not only on the ledger name. A
                        ' name that holds both Ô and â gets every "?" and every replacement
                        ' character turned into Ô, because the Ô check comes first.
                        If Ledger.Contains("&#194;") Then

                            Try
                                ' Every plain "?" and every Unicode replacement character anywhere
                                ' in the reply, including narrations and party names, is rewritten
                                ' as Â. The other branches do the same for their own letter.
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

                            ' For a ledger without any of the listed letters, every "?" in the
                            ' reply is deleted and the replacement character is left alone. A
                            ' narration ending "Paid?" therefore arrives as "Paid".
                            responseStr = responseStr.Replace("?", "")

                        End If

                    Catch ex As Exception
                    End Try

                    ' HttpReplace runs here and again just after this Try block, so a ledger whose
                    ' request succeeds calls it twice.
                    Try
                        'Progress Bar Calculations
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception

                    'Progress Bar End
                    EndProgressBar()

                    ' This exit is reached when building the request or calling
                    ' Response_TallyRequest throws. The method leaves at once: later ledgers are
                    ' not requested, no worksheet is created, and rows already added to the grid
                    ' stay there.
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' Only ScreenUpdating is restored on this exit; DisplayAlerts stays off.
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Exit Sub

                End Try

                ' This call also runs for a ledger whose reply turns out blank, because the blank
                ' check comes after it.
                Try
                    'Progress Bar Calculations
                    HttpReplace()
                Catch ex As Exception
                End Try

                'Progress Bar End
                EndProgressBar()

                ' Ledger holds the escaped form here, so a name with "&" is shown with "&amp;".
                processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

                'Checking if response is blank or not
                If responseStr = Nothing Then
                    'Progress Bar End
                    EndProgressBar()
                    ' VB treats a string compared with Nothing as equal when it is Nothing or "",
                    ' so an empty reply is skipped the same way as a missing one, and no rows are
                    ' added for it.
                    Continue For
                End If

                Try
                    Dim sourceString As String = responseStr
                    ' Encoded line breaks and &quot; are removed from the raw text before parsing.
                    ' Narrations therefore come out on one line and without double quotes.
                    Dim CleanPattern = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim OutputString As String = CleanPattern.Replace(sourceString, "")
                    responseStr = OutputString
                Catch ex As Exception
                End Try

                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow in a
                    ' document. Leaving it in would make the first XmlDocument.Load throw and
                    ' force the file fallback below.
                    responseStr = responseStr.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try

                ' An exception that escapes the inner catches ends the vouchers of this ledger.
                ' The outer catch then shows it and moves on to the next checked ledger.
                Try

                    ' A fresh document is made for each ledger, so vouchers from one reply never
                    ' mix with another's.
                    Dim doc As New XmlDocument

                    Try
                        ' If the text does not parse, GetNewXMLFile is given the reply and the
                        ' document is loaded from test_Db.XML in the T_CAAT folder. The same path
                        ' serves every ledger that needs this fallback, and it is deleted only
                        ' after all ledgers are done. If that second load also fails, the outer
                        ' catch reports it.
                        doc.Load(New StringReader(responseStr))
                    Catch ex As Exception

                        'If any XML Format issue, then create a new xml file
                        GetNewXMLFile(responseStr)

                        'then load the new xml file
                        doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                    End Try

                    ' The absolute path is matched from the document root, so only VOUCHER
                    ' elements directly under ENVELOPE/BODY/DATA/COLLECTION count. A reply of any
                    ' other shape gives an empty list and no rows.
                    Dim _nodelist As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' Each voucher becomes one grid row for each ledger line found in the three
                    ' lists below, or a single row if it has none.
                    For Each _node As XmlNode In _nodelist

                        Dim DateOfVch As String = ""
                        Dim VchType As String = ""
                        Dim VchNumber As String = ""
                        Dim PartyLedName As String = ""
                        Dim VchNarration As String = Nothing
                        Dim DateOfVch_formatted As String = Nothing
                        ' The default "NO" keeps the optional prefix off when ISOPTIONAL is
                        ' missing.
                        Dim isOptional As String = "NO"

                        ' These two members are reset for each voucher and then collect the names
                        ' of all its ledger lines. For example, lines Purchase and Input CGST give
                        ' "Purchase , Input CGST , " with a count of 2.
                        LedgerNameContainsGST = Nothing
                        LedgerNameContainsGST_Count = 0

                        ' The four reads share one Try, so the first missing element makes
                        ' SelectSingleNode return Nothing, .InnerText throw, and the remaining
                        ' reads be skipped. A voucher without VOUCHERTYPENAME therefore also has
                        ' an empty number, and ISOPTIONAL is never read for it.
                        Try
                            DateOfVch = _node.SelectSingleNode("DATE").InnerText
                            VchType = _node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Attendance vouchers are skipped before any row is added, so they
                                ' never reach the grid or the GST test. Continue For is allowed to
                                ' leave the Try blocks here.
                                If VchType = "Attendance" Then Continue For
                            Catch ex As Exception
                            End Try

                            VchNumber = _node.SelectSingleNode("VOUCHERNUMBER").InnerText

                            isOptional = _node.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The test ignores letter case, so ISOPTIONAL "Yes", "YES" or "yes"
                            ' turns voucher number 12 into "(Optional) 12". That text is what
                            ' column D later holds.
                            If LCase(isOptional) = LCase("Yes") Then
                                VchNumber = "(Optional) " & VchNumber
                            End If

                        Catch ex As Exception
                        End Try

                        Try
                            ' A missing PARTYNAME leaves the party cell as an empty string.
                            PartyLedName = _node.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' When NARRATION is missing, VchNarration stays Nothing, and the
                            ' narration cell is left empty.
                            VchNarration = _node.SelectSingleNode("NARRATION").InnerText
                            VchNarration = VchNarration.Replace("&#13;&#10;", "")
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is read as yyyymmdd. Characters 7 to 8 give the day, 5 to 6 are
                            ' passed to getMonthName, and 1 to 4 give the year, separated by
                            ' spaces.
                            If DateOfVch IsNot Nothing AndAlso DateOfVch <> "" Then
                                ' Whether CDate succeeds or throws, the cell gets the same text,
                                ' because both the next line and the catch build it. A DATE
                                ' shorter than eight characters makes Substring throw in the catch
                                ' as well, which ends this ledger's vouchers through the outer
                                ' catch.
                                DateOfVch_formatted = CDate(DateOfVch.Substring(6, 2) & "/" & DateOfVch.Substring(4, 2) & "/" & DateOfVch.Substring(0, 4))

                                DateOfVch_formatted = DateOfVch.Substring(6, 2) & " " & getMonthName(DateOfVch.Substring(4, 2)) & " " & DateOfVch.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            DateOfVch_formatted = DateOfVch.Substring(6, 2) & " " & getMonthName(DateOfVch.Substring(4, 2)) & " " & DateOfVch.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' The grid layout is fixed at eight columns: 0 date, 1 ledger name, 2
                            ' voucher type, 3 voucher number, 4 amounts that carried a minus sign,
                            ' 5 other amounts, 6 party and 7 narration. On the sheet these become
                            ' columns A to H.
                            DGV_DisplayExt.ColumnCount = 8
                        Catch ex As Exception
                        End Try

                        ' This first row of the voucher carries the date, type, number, party and
                        ' narration. Columns 1, 4 and 5 are then filled from its first ledger
                        ' line, whichever list that comes from. Only this row gets the narration.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateOfVch_formatted
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyLedName
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(7).Value = VchNarration

                        'Ledger Entries
                        Dim _nodelist_LedEnt As XmlNodeList = _node.SelectNodes("LEDGERENTRIES.LIST")

                        ' CountNodes is shared by all three loops. It decides whether a line fills
                        ' the row already added (count 0) or adds a new one, and the GST step uses
                        ' it as the number of rows this voucher produced.
                        Dim CountNodes As Integer = 0

                        For Each _node_LedEnt As XmlNode In _nodelist_LedEnt

                            If CountNodes = 0 Then

                                Dim LedName As String = ""
                                Dim Amt As String = ""

                                Try
                                    LedName = _node_LedEnt.SelectSingleNode("LEDGERNAME").InnerText

                                    ' The name is added before AMOUNT is read. A line with a name
                                    ' but no AMOUNT still counts toward the GST test and the
                                    ' count, and it shows its name with empty amount cells.
                                    LedgerNameContainsGST = LedgerNameContainsGST & LedName & " , "
                                    LedgerNameContainsGST_Count = LedgerNameContainsGST_Count + 1

                                    Amt = _node_LedEnt.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName

                                ' A minus sign sends the amount to column 4 with the sign removed,
                                ' so "-1500.00" shows as 1500.00. With an "=", only the text after
                                ' it is kept: "X = -₹ 8000.00" keeps " -₹ 8000.00", which becomes
                                ' " 8000.00", and the cleanup after the loop strips the space.
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim StringArr() As String = Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = StringArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    ' Amounts without a minus sign go to column 5. "X = ₹ 8000.00"
                                    ' splits into " ₹ 8000.00", and removing " ₹ " leaves 8000.00;
                                    ' a plain "2500.00" is copied as it is.
                                    If Amt.Contains("=") Then
                                        Dim StringArr() As String = Amt.Split("=")
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = StringArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amt
                                    End If
                                End If

                            Else

                                ' Continuation rows repeat the date, type, number and party but
                                ' not the narration. Each row can then be filtered or sorted on
                                ' its own while the narration appears only once per voucher.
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
                            CountNodes = CountNodes + 1
                        Next

                        ' Lines here continue the same CountNodes. If the first list had entries,
                        ' every line here gets a new row; if it had none, the first line here
                        ' fills the voucher's row. An exception stops only the rest of this list.
                        Try
                            'ALLLEDGERENTRIES.LIST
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

                        ' Only the ACCOUNTINGALLOCATIONS.LIST elements nested in
                        ' ALLINVENTORYENTRIES.LIST are read; no other inventory detail reaches the
                        ' grid. The row logic is the same as for the two lists above.
                        Try
                            'ALLINVENTORYENTRIES.LIST -> ACCOUNTINGALLOCATIONS.LIST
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

                        Try
                            ' The test runs on the joined ledger names of one voucher in any letter
                            ' case, so a name written as "Igst" matches. If the voucher had no
                            ' ledger lines, the string stays Nothing and ToUpper throws. The catch
                            ' then leaves the voucher's row as it is.
                            If LedgerNameContainsGST.ToUpper().Contains("IGST") Or
                                LedgerNameContainsGST.ToUpper().Contains("CGST") Or
                                LedgerNameContainsGST.ToUpper().Contains("SGST") Then
                            Else
                                ' A voucher with three ledger lines has CountNodes 3 and added
                                ' three rows at the end of the grid. j from 1 to 3 blanks rows
                                ' RowCount-1, RowCount-2 and RowCount-3, which are exactly its
                                ' rows.
                                For j = 1 To CountNodes
                                    ' Blanking the voucher number is how vouchers without tax
                                    ' ledgers are dropped. The AutoFilter step near the end
                                    ' deletes every row whose voucher number is empty. j counts
                                    ' back from the last grid row, one row for each ledger line
                                    ' of this voucher, named or not.
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - (j)).Cells(3).Value = ""
                                Next
                            End If
                        Catch ex As Exception
                        End Try

                    Next

                Catch ex As Exception
                    ' After this message, the loop goes on with the next checked ledger. Rows
                    ' already added for this ledger's earlier vouchers stay in the grid.
                    MessageBox.Show("Error in reading " & Ledger & " Transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try

            Next

            '
            ' Removing currency symbols and spaces from the amount columns
            ' 
            Try

                ' After all ledgers, each amount cell is reduced to digits and dots. For example,
                ' " 8000.00" becomes 8000.00 and "1,500.00" becomes 1500.00, so Excel reads the
                ' pasted text as numbers.
                For index = 0 To DGV_DisplayExt.Rows.Count - 1
                    If DGV_DisplayExt.Rows(index).Cells(4).Value IsNot Nothing Then
                        DGV_DisplayExt.Rows(index).Cells(4).Value = DGV_DisplayExt.Rows(index).Cells(4).Value.ToString.Replace("-", "")

                        Dim original As String = DGV_DisplayExt.Rows(index).Cells(4).Value
                        If original <> Nothing Then
                            ' For Each walks the string as it was when the loop began, so
                            ' reassigning original inside the loop does not disturb it. Each
                            ' Replace removes every copy of that character at once.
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
                        DGV_DisplayExt.Rows(index).Cells(5).Value = original
                    End If


                Next

            Catch ex As Exception
            End Try

            ' This alignment affects only the grid's display. The text copied to the clipboard
            ' later is unaffected.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            'File Name 
            GFName = "DayBook_Extract"

            ' Vouchers dropped for lacking a GST name still have rows at this point, so this
            ' branch runs only when no voucher at all was read. A run in which every voucher lacks
            ' those names passes this check, and the filter step later removes all of its data
            ' rows.
            If DGV_DisplayExt.RowCount = 0 Then

                EndProgressBar()

                'ADD Worksheet
                Dim NoRecSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                ' Worksheets.Add makes the new sheet active, which is why the name and the message
                ' go to ActiveSheet.
                Dim NoRecSheetName As String = "ExpVchWithGST"
                Try
                    ' The name returned by ListOfSheetNames is applied to the new sheet. If either
                    ' call throws, the sheet keeps the default name Excel gave it.
                    SheetFileName = ListOfSheetNames(NoRecSheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit

                ' Leaving here skips everything after the main Try, including EmpRow, the filter
                ' step and the removal of an empty Sheet1.
                Exit Sub
            End If

            'ADD Worksheet
            Dim ExpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            ' As in the empty case, the new sheet becomes active on Add. Every later step
            ' addresses it only as ActiveSheet, so nothing may activate another sheet before the
            ' formatting is done.
            Dim ExpSheetName As String = "ExpVchWithGST"
            Try
                SheetFileName = ListOfSheetNames(ExpSheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch
            End Try

            'DATA Organisation
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            For j = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Headers go in row 1, one column per grid column, so grid column 3, the voucher
                ' number, lands in sheet column D.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_DisplayExt.Columns(j).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The whole grid is copied as tab-separated Unicode text without headers and put
                ' on the system clipboard, replacing what was there. Excel splits the pasted text
                ' into columns at the tabs.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim dataObject As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataObject, TextDataFormat.UnicodeText)

                ' Pasting at A3 leaves row 2 empty. Its empty column D means the later filter on
                ' blank voucher numbers removes row 2 along with the dropped vouchers.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select
                Globals.ThisAddIn.Application.ActiveSheet.Paste
            End With

            ' xlWorkSheet is not used after this call. Later steps reach the sheet through
            ' ActiveSheet again.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            'Making Alignments Proper
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            ' These sheet-wide alignments are set first. The per-column settings further down
            ' override them for columns A to H.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, freezing panes keeps row 1, the header row, visible while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ''''''''''''''''''''''''''''
            ' Longer Column fields formatting
            ''''''''''''''''''''''''''''
            For j As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' After autofit, any column wider than 80 is cut back to 80 and wraps its text, so
                ' a long narration or ledger name does not stretch the sheet.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select
            Next

            Try
                ' Final alignment per column: A, D, E and F to the right, and B, C, G and H to the
                ' left. The later setting wins, so column A ends right-aligned even though it was
                ' set to the left above.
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

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                ' E and F hold grid columns 4 and 5, the two amount columns. The Comma style is
                ' applied to whole columns, including the header cell.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            'Progress Bar End
            EndProgressBar()

            'When extraction is complete, remove the temporary xml file
            Try
                ' The fallback file is kept until every ledger has been read, because each failed
                ' parse reloads from this same path.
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

            ' ScreenUpdating and DisplayAlerts are restored here only when an exception reaches
            ' this catch. The method then stops, so the steps below do not run on whichever sheet
            ' is active.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            MessageBox.Show("Error in Extraction: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End Try

        Try
            ' EmpRow runs only when the main Try finished without reaching an Exit Sub.
            EmpRow()
        Catch ex As Exception
        End Try


        ''''''''''''''''''''''''''''''''''
        '
        ' Formatting of Output Sheets
        '
        ''''''''''''''''''''''''''''''''

        Try

            ' Make the Narration column very large so that even long narrations can be read
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select
            ' H holds the narration. Setting it to 50 here replaces the limit of 80 applied
            ' earlier, whatever width autofit had given it.
            Globals.ThisAddIn.Application.Selection.ColumnWidth = 50

            'Set wrap text as true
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
            ' AutoFilter with no arguments on A1 toggles filter buttons on the header region
            ' around A1.
            Globals.ThisAddIn.Application.Selection.AutoFilter

        Catch ex As Exception
        End Try

        '
        ' Checking if all the records are blank, except for the headers 
        '
        Try

            ' The used range starts at row 1 because of the headers. With headers, the empty row 2
            ' and ten data rows, lrow is 12, rows 2:12 are selected and the filter covers A1:H12.
            Dim lrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lrow & "").Select
            ' Field 4 is column D, the voucher number, and the criterion "=" shows only blank
            ' cells. After this, only the emptied rows of dropped vouchers and the blank row 2
            ' stay visible.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & lrow & "").AutoFilter(Field:=4, Criteria1:="=")

            ' The selection was made before the filter was applied, and deleting rows in a
            ' filtered range removes only the visible ones. This leaves the vouchers that kept
            ' their numbers.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData clears the filter criteria so the kept rows show again. It throws when
            ' no criteria are active, and the empty catch covers that case.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
        End Try

        ''''''''''''''''''''''''''''''''
        ' Checking if all the records are no records found 
        '
        Try
            CheckRecordsAvailableOrNot()
        Catch ex As Exception
        End Try

        'Progress Bar End
        EndProgressBar()

        Try
            ' Deleting a sheet normally asks for confirmation, and with alerts off it goes through
            ' silently. Only an empty "Sheet1" is deleted. If there is no "Sheet1", the call throws
            ' and the catch ignores it.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.Sheets("Sheet1").UsedRange) = 0 Then
                Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
            End If
        Catch ex As Exception
        End Try

        ' The header row formatting is applied once more after the row deletions and filter steps
        ' above, on whichever sheet is active at this point.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------

End Class
