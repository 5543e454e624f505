' Pulls journal vouchers for each ledger name in Ary_SalesAccountLedgers from an XML export server
' and writes them to a new Excel worksheet. For each ledger, the name is escaped into an XML
' request held in the form field RequestXML, Response_TallyRequest returns the reply text, and the
' reply is patched for accented letters, stripped of some entities and control characters, and
' then parsed with XmlDocument. Each kept voucher entry becomes one row in DGV_DisplayExt, which
' holds the data between parsing and Excel. Once all ledgers are read, the amount columns are
' reduced to digits and points, and the grid is copied through the clipboard into a sheet added
' after the active one and then formatted.
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports WINEXCEL = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region "Sales transaction with journal amount"
    ''' <summary>
    ''' The sub takes no arguments and returns nothing; its results go into DGV_DisplayExt and the
    ''' active workbook. Many steps sit in empty catch blocks, so a missing node or a failed
    ''' formatting call usually leaves a cell or setting unchanged instead of stopping the run.
    ''' </summary>
    Private Sub SalesTransactionsWithJournal()
        ' Holds the raw reply text for the current ledger and is set to Nothing again before each
        ' request.
        Dim TempResponse As String
        Dim VoucherNodes As XmlNodeList
        Dim VoucherEntry As XmlNode

        Dim VoucherDate, VoucherType, VoucherNumber As String
        ' Holds the display date built from the voucher's DATE; if it stays Nothing, column 0 of
        ' the row is left blank.
        Dim strDay As String

        ' Screen updating is turned off for the many cell and selection calls below, and
        ' DisplayAlerts is turned off so that Excel does not prompt while sheets are added and
        ' changed.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The grid must be unbound before Rows.Clear, because a DataGridView bound to a DataSource
        ' throws when its rows are cleared directly. It stays unbound so that rows can be added
        ' one at a time below.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()

        Try
            ' The progress display starts once here, but EndProgressBar is called for every ledger
            ' further down and again at the end.
            StartProgressBar1()

            ' RequestXML is a form-level field, so clearing it here means no request text from an
            ' earlier run remains in it before the loop assigns a new one.
            TempResponse = Nothing
            RequestXML = Nothing

            ' Ledgers are handled one at a time, and all their vouchers go into the same grid, so
            ' one sheet ends up holding rows for every ledger in the order of
            ' Ary_SalesAccountLedgers.
            For Each LValue As Object In Ary_SalesAccountLedgers


                ' Ledger is a form-level field, so after the loop it keeps the encoded name of the
                ' last ledger processed.
                Ledger = LValue.ToString

                ' Each check below runs in turn, so every listed character found is rewritten.
                If Ledger.Contains("&") = True Then
                    ' The "&" step must run before any of the letter steps below. Those steps
                    ' insert "&#...;" references, and if "&" were escaped afterwards, each one
                    ' would become "&amp;#...;" and reach the server as literal text.
                    Try
                        ' The request is built by string concatenation into raw XML, so a bare "&"
                        ' in a ledger name would make the envelope malformed. "&amp;" keeps it
                        ' well formed, and the server reads it back as "&".
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' Double quotes are dropped rather than escaped, because the name is placed
                ' between literal quote marks inside CHILDOF, and a quote in the name would end
                ' that quoted value early. The ledger is then requested under its name without the
                ' quotes.
                If Ledger.Contains("""") = True Then
                    Try
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                End If
                ' Each branch tests and replaces one exact character, so any accented letter not
                ' in this list passes through unchanged and is sent as it is.
                If Ledger.Contains("Â") = True Then
                    Try
                        ' Each accented letter is sent as a decimal numeric character reference of
                        ' its Unicode code point. For example, Â is U+00C2, which is 194, giving
                        ' "&#194;". The other branches follow the same rule, such as Ẑ, which is
                        ' U+1E90 = 7824.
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
                ' Angle brackets are escaped last. Because "&" was already handled, the "&" in
                ' "&lt;" and "&gt;" is not escaped again. For example, "A<B & C" first becomes
                ' "A<B &amp; C" and then "A&lt;B &amp; C".
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")


                Try
                    ' The envelope asks for an export of a collection named Vouchers of Party,
                    ' limited by CHILDOF to the encoded ledger, and the FETCH list names the
                    ' fields wanted on each voucher. The dates come from the two date pickers
                    ' without zero padding and are wrapped in literal quotes, so day 5 of month 3
                    ' gives "5/3/" followed by the four-digit year, inside quotes.
                    RequestXML = "<ENVELOPE>" _
                               & "<HEADER>" _
                               & "<VERSION>1</VERSION>" _
                               & "<TALLYREQUEST>Export</TALLYREQUEST>" _
                               & "<TYPE>Collection</TYPE>" _
                               & "<ID>Vouchers of Party</ID>" _
                               & "</HEADER>" _
                               & "<BODY>" _
                               & "<DESC>" _
                               & "<STATICVARIABLES>" _
                               & "<EXPLODEFLAG>Yes</EXPLODEFLAG>" _
                               & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                               & "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE>" _
                               & "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE>" _
                               & "</STATICVARIABLES>" _
                               & "<TDL>" _
                               & "<TDLMESSAGE>" _
                               & "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" _
                               & "<TYPE>VOUCHERS:LEDGER</TYPE>" _
                               & "<CHILDOF>""" & Ledger & """</CHILDOF>" _
                               & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH>" _
                               & "</COLLECTION>" _
                               & "</TDLMESSAGE>" _
                               & "</TDL>" _
                               & "</DESC>" _
                               & "</BODY>" _
                               & "</ENVELOPE>"

                    ' Clearing the reply before the call means a failed call leaves Nothing
                    ' instead of the previous ledger's reply.
                    TempResponse = Nothing
                    ' Response_TallyRequest takes no argument, and RequestXML, filled just above,
                    ' is the only request data set before the call. An exception here or while
                    ' building the envelope reaches the catch below and ends the whole sub.
                    TempResponse = Response_TallyRequest()

                    Try

                        ' The reply is patched according to the first encoded letter found in
                        ' Ledger, tested in the same order as the encoding steps. Every "?" and
                        ' every U+FFFD replacement character anywhere in the reply becomes that
                        ' one letter. For example, a ledger holding both Ê and â matches "&#202;"
                        ' first, so all of them become Ê. If TempResponse is Nothing, Replace
                        ' throws and the surrounding catch skips the patching without a message.
                        If Ledger.Contains("&#194;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Â")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#264;") = True Then

                            Try
                                TempResponse = TempResponse.Replace("?", "Ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ĉ")
                            Catch ex As Exception

                            End Try

                        ElseIf Ledger.Contains("&#202;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ê")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#284;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#292;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#206;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Î")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#308;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#212;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ô")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#348;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#219;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Û")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#372;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#374;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7824;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "Ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "Ẑ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#226;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "â")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "â")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#265;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ĉ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ĉ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#234;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ê")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ê")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#285;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ĝ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ĝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#293;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ĥ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ĥ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#238;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "î")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "î")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#309;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ĵ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ĵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#244;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ô")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ô")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#349;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ŝ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ŝ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#251;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "û")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "û")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#373;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ŵ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ŵ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#375;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ŷ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ŷ")
                            Catch ex As Exception

                            End Try
                        ElseIf Ledger.Contains("&#7825;") = True Then
                            Try
                                TempResponse = TempResponse.Replace("?", "ẑ")
                            Catch ex As Exception
                            End Try
                            Try
                                TempResponse = TempResponse.Replace("�", "ẑ")
                            Catch ex As Exception

                            End Try
                        Else
                            ' When the name holds no encoded letter, every "?" in the reply is
                            ' removed instead, so a "?" in a narration or in any other value
                            ' disappears too.
                            TempResponse = TempResponse.Replace("?", "")
                        End If

                    Catch ex As Exception
                    End Try

                    Try
                        ' HttpReplace is called here and again just after this block, and any
                        ' exception from either call is ignored.
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' A failure while building the request or in Response_TallyRequest stops the
                    ' whole run. Screen updating is turned back on and the sub returns, so later
                    ' ledgers are not requested, no sheet is written, and the EmpRow and
                    ' AutoFilter steps at the end are skipped.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' EndProgressBar runs for each ledger before the status text below is shown.
                EndProgressBar()
                ' The progress text shows Ledger after encoding, so a name with "&" appears as
                ' "&amp;".
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' An empty response skips only this ledger, and the ledgers after it are still
                ' requested.
                If TempResponse = Nothing Then
                    EndProgressBar()
                    ' In VB, a string compared with Nothing using = is also equal when it is
                    ' empty, so both a Nothing reply and an empty reply take this path to the next
                    ' ledger.
                    Continue For
                End If

                '''''Remove Special Characters'''''
                Try
                    Dim input As String = TempResponse
                    ' Encoded CR/LF and &quot; entities are removed before parsing, so multi-line
                    ' values collapse onto one line and quotation marks inside values are lost.
                    Dim Pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The alternation lists the CR+LF pair first, so a pair is removed as one
                    ' match, and lone &#10; or &#13; are removed too. Other entities, such as
                    ' &amp; and &lt;, are left for XmlDocument to decode.
                    Dim result As String = Pattern.Replace(input, "")
                    TempResponse = result
                Catch ex As Exception
                End Try

                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow, so
                    ' XmlDocument.Load would reject the reply if it were left in; it is turned
                    ' into a space instead.
                    TempResponse = TempResponse.Replace(ChrW(5), " ")
                Catch ex As Exception
                End Try


                Try
                    Dim XmlDoc As New XmlDocument()
                    Try
                        ' On a parse failure, the response is handed to GetNewXMLFile and the
                        ' document is loaded from test_Db.XML under pfFolderPath instead. If that
                        ' load also throws, the catch at the end of this block tells of it and
                        ' skips every voucher for this ledger.
                        XmlDoc.Load(New StringReader(TempResponse))
                    Catch ex As Exception
                        GetNewXMLFile(TempResponse)
                        XmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The XPath is absolute, so a reply whose root or nesting differs gives an
                    ' empty node list, and the ledger adds no rows without any message.
                    VoucherNodes = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each VoucherEntry In VoucherNodes
                        ' The fields are reset for each voucher, so a missing node leaves a blank
                        ' cell instead of the previous voucher's value.
                        VoucherDate = ""
                        VoucherType = ""
                        VoucherNumber = ""
                        strDay = Nothing
                        Try
                            ' If DATE or VOUCHERTYPENAME is missing, SelectSingleNode returns
                            ' Nothing and reading InnerText throws. The catch swallows that, so
                            ' the Journal test below is not reached and the voucher goes on with
                            ' whatever was read so far.
                            VoucherDate = VoucherEntry.SelectSingleNode("DATE").InnerText
                            VoucherType = VoucherEntry.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            Try
                                ' Only vouchers whose type name equals "Journal" are kept.
                                ' Continue For moves to the next voucher, because the voucher loop
                                ' is the innermost For around this line.
                                If VoucherType <> "Journal" Then
                                    Continue For
                                End If
                            Catch ex As Exception
                            End Try
                            ' A missing VOUCHERNUMBER leaves the number blank but keeps the
                            ' voucher.
                            VoucherNumber = VoucherEntry.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATE is read as eight characters in year, month, day order:
                            ' characters 0-3 are the year, 4-5 the month and 6-7 the day. If
                            ' characters 6-7 are "09" and 4-5 are "11", strDay becomes "09 "
                            ' followed by getMonthName("11"), a space and the year.
                            If VoucherDate IsNot Nothing AndAlso VoucherDate <> "" Then
                                ' CDate parses the dd/MM/yyyy text under the current culture.
                                ' Whether it succeeds or the catch runs, strDay ends as the same
                                ' day, month name and year text.
                                strDay = CStr(CDate(VoucherDate.Substring(6, 2) & "/" & VoucherDate.Substring(4, 2) & "/" & VoucherDate.Substring(0, 4)))
                                strDay = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' If DATE is shorter than eight characters, this Substring throws as
                            ' well. That exception is not caught here; it reaches the catch at the
                            ' end of the ledger block, which shows a message and skips the rest of
                            ' this ledger's vouchers.
                            strDay = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' Six columns match the cells written below: 0 date, 1 ledger name, 2
                            ' voucher type, 3 voucher number, 4 amounts that carried a minus sign,
                            ' and 5 all other amounts. Setting the count again on each row leaves
                            ' the columns as they are once it is already six.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception
                        End Try
                        ' This is the voucher's first row. The first ledger entry found in any of
                        ' the three lists below fills its ledger and amount cells. If the voucher
                        ' has no entries at all, the row keeps only the date, type and number.
                        DGV_DisplayExt.Rows.Add()
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = strDay
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                        Dim LedgerEntries As XmlNodeList = VoucherEntry.SelectNodes("LEDGERENTRIES.LIST")
                        ' EntryCount is shared by the three entry lists, so only the voucher's
                        ' very first entry goes on the row added above. Every later entry, even
                        ' one from another list, gets a new row that repeats the date, type and
                        ' number. A voucher with no LEDGERENTRIES.LIST and three
                        ' ALLLEDGERENTRIES.LIST nodes fills the first row and adds two more.
                        Dim EntryCount As Integer = 0
                        For Each LedgerEntry As XmlNode In LedgerEntries
                            If EntryCount = 0 Then
                                Dim LedgerName As String = ""
                                Dim Amount As String = ""
                                Try
                                    LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                ' The sign decides the column: a value containing "-" goes to
                                ' column 4, and any other value goes to column 5. For a plain
                                ' "-1200.00", the minus is removed, giving "1200.00".
                                If Amount.Contains("-") Then
                                    ' When the value holds "=", only the part after the first "="
                                    ' is kept. For "X = -₹ 4000.00", part 1 is " -₹ 4000.00", and
                                    ' removing "-₹ " leaves " 4000.00"; the cleanup after all
                                    ' ledgers strips the leading space. A value with more than one
                                    ' "=" keeps only the text between the first two.
                                    If Amount.Contains("=") Then
                                        Dim AmountParts As String() = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountParts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim AmountParts As String() = Amount.Split("="c)
                                        ' For the positive form, the removed text is " ₹ " with a
                                        ' space on each side, so " ₹ 4000.00" becomes "4000.00".
                                        ' Any other spacing is left for the cleanup after the
                                        ' loop.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountParts(1).Replace(" ₹ ", "")
                                    Else
                                        ' A missing AMOUNT node leaves Amount empty, which takes
                                        ' this path and writes an empty cell.
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            Else
                                ' Entries after the first get their own row, which copies the
                                ' voucher's date, type and number so that each row in the sheet
                                ' stands on its own.
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = strDay
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                Dim LedgerName As String = ""
                                Dim Amount As String = ""
                                Try
                                    LedgerName = LedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = LedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim AmountParts As String() = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountParts(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim AmountParts As String() = Amount.Split("="c)
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountParts(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                            End If
                            EntryCount = EntryCount + 1
                        Next

                        Try
                            ' Unlike the LEDGERENTRIES.LIST loop above, this loop and the next one
                            ' sit in Try blocks. A failure in either ends only that list for this
                            ' voucher, and the next list is still read.
                            Dim AllLedgerEntries As XmlNodeList = VoucherEntry.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each AllLedgerEntry As XmlNode In AllLedgerEntries
                                If EntryCount = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        LedgerName = AllLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = AllLedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim AmountParts As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim AmountParts As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = strDay
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    Dim LedgerName As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        LedgerName = AllLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = AllLedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim AmountParts As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim AmountParts As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                End If
                                EntryCount = EntryCount + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' The relative path reaches the accounting allocations nested under
                            ' each inventory entry of the voucher. Each allocation is treated as
                            ' one more ledger entry, under the same row and column rules.
                            Dim AccountingAllocations As XmlNodeList = VoucherEntry.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each AccountingAllocation As XmlNode In AccountingAllocations
                                If EntryCount = 0 Then
                                    Dim LedgerName As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        LedgerName = AccountingAllocation.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = AccountingAllocation.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim AmountParts As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim AmountParts As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = strDay
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    Dim LedgerName As String = ""
                                    Dim Amount As String = ""
                                    Try
                                        LedgerName = AccountingAllocation.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = AccountingAllocation.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim AmountParts As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountParts(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim AmountParts As String() = Amount.Split("="c)
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountParts(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                End If
                                EntryCount = EntryCount + 1
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' Ledger is the encoded name here, so a name with "&" shows as "&amp;". Rows
                    ' already added for earlier vouchers of this ledger stay in the grid, and the
                    ' loop goes on to the next ledger.
                    MessageBox.Show("Unable to read transactions of " & Ledger & ": " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Next



            Dim i, Rowcount As Integer

            ' Rowcount is the last row index, so the loop runs from index 0 through Rows.Count -
            ' 1.
            Rowcount = DGV_DisplayExt.Rows.Count - 1
            Try
                For i = 0 To Rowcount
                    If Not (DGV_DisplayExt.Rows(i).Cells(4).Value Is Nothing) Then
                        ' Any minus still in column 4, such as one after the "=" part, is removed
                        ' before the character filter runs.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = DGV_DisplayExt.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim stringToCheck As String = CStr(DGV_DisplayExt.Rows(i).Cells(4).Value)

                        ' In VB, an empty string also equals Nothing, so empty cells skip the
                        ' filter and are written back empty.
                        If stringToCheck <> Nothing Then

                            ' For Each walks the string as it was when the loop began, while each
                            ' Replace removes every copy of a rejected character from the working
                            ' copy. For " 4,000.00", the space and the comma go, leaving
                            ' "4000.00"; only the digits 0-9 and "." survive.
                            For Each c As Char In stringToCheck
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                        ' do nothing
                                    Case Else
                                        stringToCheck = stringToCheck.Replace(CStr(c), String.Empty)
                                End Select
                            Next
                        End If

                        ' Cells are written back as strings, so the grid and the pasted text carry
                        ' plain numbers without signs, currency marks or separators.
                        DGV_DisplayExt.Rows(i).Cells(4).Value = stringToCheck
                    End If

                    If Not (DGV_DisplayExt.Rows(i).Cells(5).Value Is Nothing) Then

                        ' Column 5 gets the same filter. It needs no separate minus step, because
                        ' "-" is neither a digit nor a point and the filter removes it.
                        Dim stringToCheck5 As String = CStr(DGV_DisplayExt.Rows(i).Cells(5).Value)

                        If stringToCheck5 <> Nothing Then

                            For Each c As Char In stringToCheck5
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                        ' do nothing
                                    Case Else
                                        stringToCheck5 = stringToCheck5.Replace(CStr(c), String.Empty)
                                End Select
                            Next
                        End If

                        DGV_DisplayExt.Rows(i).Cells(5).Value = stringToCheck5
                    End If
                Next
            Catch ex As Exception
            End Try
            ' This right alignment affects only the grid display; the sheet's alignment is set
            ' separately below.
            DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is set for this report before either sheet path runs.
            GFName = "SalesTransAccountingJV"

            ' With no rows at all, a sheet is still added, holding only a no-records note. Exit
            ' Sub below also skips deleting test_Db.XML and the EmpRow and AutoFilter steps at the
            ' end.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()

                Try
                    ' Worksheets.Add with After places the new sheet right after the current
                    ' active sheet and makes it active, so every ActiveSheet call that follows
                    ' works on the new sheet.
                    Dim oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim Remove1 As String = "SalesTransAccountingJV"
                    Try
                        ' If ListOfSheetNames or the rename throws, the sheet keeps the name Excel
                        ' gave it.
                        SheetFileName = ListOfSheetNames(Remove1)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception

                    End Try

                    ' The whole sheet is selected and cleared. The selection stays on that full
                    ' range, so the Bold setting two lines down applies to every cell, not only to
                    ' A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Exit Sub
            End If
            ' The data sheet is added in the same way and stays the active sheet for the rest of
            ' the sub.
            Dim oSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Remove As String = "SalesTransAccountingJV"
            Try
                SheetFileName = ListOfSheetNames(Remove)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            For I = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1) = DGV_DisplayExt.Columns(I).HeaderText.ToString

            Next

            Dim OXLSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With OXLSheet
                ' Only row 1 is bolded here. The data is pasted starting at A3, so row 2 stays
                ' empty between the headers and the data.
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Copying without header text keeps the grid's headers out of the paste, because
                ' row 1 already holds them. GetClipboardContent gives tab-separated Unicode text,
                ' which Excel splits into columns on paste. Putting it on the clipboard replaces
                ' whatever was copied there before.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim result8 As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(result8, TextDataFormat.UnicodeText)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                ' Paste uses the active cell A3 as its top left corner, so grid column 0 lands in
                ' column A and grid column 5 in column F.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
            End With
            ' releaseObject1 receives the sheet object after its last use in this sub.
            releaseObject1(OXLSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Every used cell is first aligned to the top and left, and the header row and chosen
            ' columns are realigned afterwards.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' With row 2 selected, FreezePanes freezes the rows above it, which keeps header row 1
            ' in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Row 1 is centered both ways and bolded after the sheet-wide left alignment. The
            ' column alignments further down then override the horizontal setting for columns A,
            ' D, E and F, including their headers.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1). _
                Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1). _
                EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1). _
                EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim i1 As Object
            ' Each used column is checked after autofit. Any column wider than 80 is capped at 80
            ' and set to wrap, so long text grows the row height instead of the column width.
            For i1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn. _
                        WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).select()
            Next


            Try
                ' Column A, which holds the date, is right aligned, overriding the left alignment
                ' set above. Columns D, E and F, which hold the voucher number and the two amount
                ' columns, are right aligned too. Application.Cells refers to the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try

                ' Columns E and F hold grid columns 4 and 5. Excel's Comma style shows thousands
                ' separators and two decimals for values that Excel has read as numbers.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()

            Try
                ' The fallback file loaded after a parse failure is removed here, once the sheet
                ' is formatted. This delete is not reached on the no-records path.
                Dim Filenames As String = pfFolderPath & "\WINCER\T_CAAT\test_Db.XML"
                If File.Exists(Filenames) Then
                    File.Delete(Filenames)
                End If
            Catch ex As Exception

            End Try


            ' FreezeHeaderRow is not wrapped in its own Try, so an exception from it goes to the
            ' outer catch below.
            FreezeHeaderRow()
            Try
                HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()

        Catch ex As Exception

            ' Any error not caught by an inner block lands here. Screen updating and alerts are
            ' turned back on, the progress bar ends and the message is shown, and the EmpRow and
            ' AutoFilter steps after this block still run.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
        Try
            ' EmpRow runs after both the normal path and the outer catch, but not after either
            ' Exit Sub.
            EmpRow()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select
            ' Called on A1 with no arguments, AutoFilter applies a filter to the region Excel
            ' finds around that cell, or removes it if the sheet already has one.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub
#End Region
End Class
