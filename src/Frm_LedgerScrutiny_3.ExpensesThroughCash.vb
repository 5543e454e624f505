' Builds a cash-expense listing in Excel from an XML export of ledger vouchers. For each name in
' Ary_ExpensesThroughCash4Ledgers, the name is escaped and a request is built for that ledger's
' vouchers between the two date pickers. Accented letters in the reply are then repaired, and the
' reply is parsed into rows of DGV_DisplayExt, one row per ledger entry. A voucher's rows are
' removed again unless one of its entries names the ledger "Cash". After all ledgers, the amount
' columns are reduced to digits and dots, and the grid is copied through the clipboard into a new
' worksheet, which is then formatted.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.OleDb
Imports System.IO
Imports WINCER_PF
Imports Microsoft.Office.Core
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extraction. The grid is emptied at the start of each call, rows accumulate
    ''' across all ledgers, and a new sheet is inserted after the active one. Most failures of
    ''' single steps are swallowed, so one bad ledger or voucher does not stop the others. Only an
    ''' exception while building the request or reading the reply ends the run with a message.
    ''' </summary>
    Private Sub ExpensesThroughCash()
        ' Screen redraw and alert prompts are switched off for the run. Within this method, both
        ' are switched back on together only in the outer Catch near the end.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The data source is cleared first because a DataGridView that is bound to a data source
        ' does not allow Rows.Clear. Once unbound, the rows added below are the grid's only
        ' content.
        DGV_DisplayExt.DataSource = Nothing
        DGV_DisplayExt.Rows.Clear()
        Try
            GlobalVariable1.StartProgressBar1()
            Dim response As String = Nothing
            ' RequestXML is cleared once before the loop. Each ledger then overwrites it with its
            ' own envelope before its reply is read.
            GlobalVariable1.RequestXML = Nothing
            ' Each ledger goes through the same cycle: escape, request, repair, parse, append
            ' rows. Ledger is a form-level member, so after the loop it still holds the last
            ' escaped name.
            For Each LedgerLoops In Ary_ExpensesThroughCash4Ledgers
                ' Ledger receives the text of the list entry. All the escaping below works on this
                ' string and leaves the list entry itself unchanged.
                Ledger = LedgerLoops.ToString
                ' Each check below runs in turn, so every listed character found is replaced. "&"
                ' goes first because the name is placed inside the XML request, where a bare "&"
                ' would make it ill-formed. Each accented letter becomes its decimal XML character
                ' reference.
                If Ledger.Contains("&") = True Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                If Ledger.Contains("""") = True Then
                    Try
                        ' Double quotes are dropped rather than escaped, because the name is later
                        ' written between literal double quotes inside CHILDOF. A name such as A"B
                        ' is requested as AB.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception
                    End Try
                End If
                ' These numeric references depend on the "&" step having already run. If the order
                ' were reversed, the "&" that opens each reference would be escaped again, turning
                ' &#194; into &amp;#194;.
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
                ' Lowercase letters get their own checks because Contains and Replace compare
                ' ordinally, so an uppercase pattern never matches its lowercase form.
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
                ' Angle brackets are escaped last. Because "&" was converted earlier, the "&"
                ' inside &lt; and &gt; stays as written, so a name A<B is sent as A&lt;B.
                Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")

                Try
                    ' The envelope asks for a VOUCHERS:LEDGER collection that is a child of the
                    ' escaped ledger name, with EXPLODEFLAG on and the fields in FETCH. Dates are
                    ' built as day/month/year without zero padding and wrapped in literal quotes.
                    ' For example, the fifth day of the third month gives 5/3/ followed by the
                    ' year. An exception here, or while reading the reply, goes to the Catch that
                    ' ends the whole run.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,ALLLEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    response = Nothing
                    ' The reply is read from GlobalVariable1.Response_TallyRequest only after
                    ' RequestXML has been set to this ledger's envelope. It is kept in the local
                    ' response for the repair and parse steps below.
                    response = GlobalVariable1.Response_TallyRequest

                    ' If the reply is Nothing, the first Replace throws and this Catch swallows
                    ' it. response stays Nothing, so the emptiness check further down skips the
                    ' ledger.
                    Try
                        ' Only one branch runs. The first numeric reference found in the escaped
                        ' name, tested in the same order as the escapes above, decides which
                        ' letter replaces every "?" and every replacement character. A name
                        ' holding both Â and ê matches &#194; only, so every placeholder becomes
                        ' Â. The replacement acts on the entire reply text, not just the ledger
                        ' name inside it.
                        If Ledger.Contains("&#194;") Then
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
                            ' When the name contains none of the listed letters, every "?" in the
                            ' reply is deleted instead. This includes any "?" inside narrations or
                            ' other fetched fields.
                            response = response.Replace("?", "")
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure here stops the run entirely. The progress bar ends, the exception
                    ' text is shown, redraw is turned back on and the method returns. Later
                    ' ledgers, the amount clean-up and the sheet output are all skipped, and
                    ' DisplayAlerts stays as it was set at the start.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                ' The progress bar ends and a status message names the ledger. The message uses
                ' the escaped text, so a name containing "&" is shown with &amp;.
                GlobalVariable1.EndProgressBar()
                WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
                ' In VB, comparing a string to Nothing with "=" is also true for "". An empty
                ' response therefore skips this ledger, keeping rows already gathered from
                ' earlier ledgers.
                If response = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Continue For
                End If

                Try
                    Dim input As String = response
                    ' Encoded line breaks and &quot; are removed before parsing. Narrations and
                    ' names lose their line breaks and double quotes. The CR LF pair is listed
                    ' first so it is matched as one unit.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacement As String = ""
                    ' Applying the pattern to the whole reply removes every match in one pass. If
                    ' this step fails, the Catch leaves response with the encoded breaks still in
                    ' place.
                    Dim result2 As String = pattern.Replace(input, replacement)
                    response = result2
                Catch ex As Exception

                End Try

                Try
                    ' Character code 5 is a control character that XML 1.0 does not allow in
                    ' content. It is turned into a space so the text can be parsed.
                    response = response.Replace(ChrW(5), " ")
                Catch ex As Exception
                End Try


                Try
                    ' The Try around the whole parse means an error anywhere in the voucher loop
                    ' abandons the rest of this ledger's vouchers. Rows already appended are kept,
                    ' and the outer loop moves on to the next ledger.
                    Dim tallyDBXmlDoc As New System.Xml.XmlDocument()
                    Try
                        ' Parsing directly from the string is tried first. If the text is not
                        ' well-formed XML, GetNewXMLFile receives the reply and the document is
                        ' loaded instead from test_Db.XML under pfFolderPath. That same file is
                        ' deleted near the end after a successful export.
                        tallyDBXmlDoc.Load(New StringReader(response))
                    Catch ex As Exception
                        GetNewXMLFile(response)
                        tallyDBXmlDoc.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Dim xmlnode As System.Xml.XmlNodeList
                    ' Only VOUCHER elements at exactly this absolute path are read. A reply shaped
                    ' differently gives an empty list and no rows for this ledger.
                    xmlnode = tallyDBXmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each BK As System.Xml.XmlNode In xmlnode
                        ' These values are reset for every voucher. CashRowCount counts the grid
                        ' rows added for this voucher, so they can all be removed if no entry is
                        ' the Cash ledger. TransArrayLedgerList collects every entry's ledger name
                        ' for that test.
                        Dim CashRowCount As Integer = 0
                        Dim TransArrayLedgerList As New ArrayList
                        Dim Date1 As String = ""
                        Dim VoucherType As String = ""
                        Dim VoucherNumber As String = ""
                        Dim Transact_Month1 As String = Nothing

                        Try
                            ' The three reads share one Try, so a missing node stops the rest.
                            ' Without DATE, nothing is read; without VOUCHERTYPENAME, only the
                            ' date is kept. SelectSingleNode returns Nothing for a missing child,
                            ' and reading InnerText from Nothing throws.
                            Date1 = BK.SelectSingleNode("DATE").InnerText
                            VoucherType = BK.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VoucherNumber = BK.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' Date1 starts as "" and is never Nothing, so the first test is always
                            ' true and this block runs even when the date is empty.
                            If Date1 IsNot Nothing = True Or Date1 <> "" Then
                                ' The stored date is read as yyyymmdd: characters 6–7 are the day,
                                ' 4–5 the month and 0–3 the year. CDate on day/month/year acts
                                ' only as a check, since its result is overwritten on the next
                                ' line. Whether or not it parses, the final text is the day, the
                                ' month name from getMonthName and the year, separated by spaces.
                                ' If the date has fewer than eight characters, Substring throws
                                ' here and again in the Catch, and that exception leaves the
                                ' voucher loop.
                                Transact_Month1 = CStr(CDate(Date1.Substring(6, 2) & "/" & Date1.Substring(4, 2) & "/" & Date1.Substring(0, 4)))
                                Transact_Month1 = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            Transact_Month1 = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                        End Try

                        Try
                            DGV_DisplayExt.Refresh()
                            ' Setting ColumnCount to 6 gives the grid exactly six columns. When it
                            ' already has six, existing rows are left alone. It runs before each
                            ' row is added.
                            DGV_DisplayExt.ColumnCount = 6
                        Catch ex As Exception

                        End Try

                        ' The voucher's first row is added before any entry is read and carries
                        ' the date, type and number. The first entry found in any of the three
                        ' lists fills the ledger and amount cells of this same row.
                        DGV_DisplayExt.Rows.Add()
                        CashRowCount += 1


                        ' Each cell is written to the row at RowCount - 1. Column layout: 0 date
                        ' text, 1 ledger name, 2 voucher type, 3 voucher number, 4 amounts that
                        ' contained "-", 5 all other amounts.
                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Transact_Month1
                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber


                        Dim LedgerList As System.Xml.XmlNodeList
                        LedgerList = BK.SelectNodes("LEDGERENTRIES.LIST")
                        ' ledgerank counts entries across all three lists and is never reset
                        ' between them. Only the very first entry reuses the row added above;
                        ' every later entry, in any list, adds its own row. For example, a voucher
                        ' with two ledger entries and one allocation produces three rows.
                        Dim ledgerank As Integer = 0
                        For Each addrss As System.Xml.XmlNode In LedgerList
                            If ledgerank = 0 Then

                                Dim LedgerName_R1 As String = ""
                                Dim DebitCredit As String = ""

                                Try
                                    ' The name is added to TransArrayLedgerList before AMOUNT is
                                    ' read, so an entry without AMOUNT still counts for the Cash
                                    ' test. An entry without LEDGERNAME adds nothing, and both its
                                    ' name and amount stay empty.
                                    LedgerName_R1 = addrss.SelectSingleNode("LEDGERNAME").InnerText
                                    TransArrayLedgerList.Add(LedgerName_R1)
                                    DebitCredit = addrss.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName_R1

                                ' The sign picks the column: an amount with "-" goes to column 4
                                ' with the minus removed, anything else to column 5. For -500.00,
                                ' column 4 gets 500.00; for 1200.00, column 5 gets it unchanged.
                                ' An empty amount has no "-" and lands as "" in column 5.
                                If DebitCredit.Contains("-") = True Then
                                    If DebitCredit.Contains("=") = True Then
                                        ' An amount containing "=" is split there, and only the
                                        ' text after the first "=" is kept, with the
                                        ' minus-currency prefix removed. Any other leftover
                                        ' characters are stripped later by the digit filter that
                                        ' runs after all ledgers.
                                        Dim value() = DebitCredit.Split("=")
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = value(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DebitCredit.Replace("-", "")
                                    End If
                                Else
                                    If DebitCredit.Contains("=") = True Then
                                        Dim value() = DebitCredit.Split("=")
                                        ' Positive amounts with "=" are split the same way, with
                                        ' the currency sign and its surrounding spaces removed.
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = value(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DebitCredit
                                    End If
                                End If
                            Else
                                Try
                                    DGV_DisplayExt.Refresh()
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try

                                ' Each later entry gets a row of its own that repeats the
                                ' voucher's date, type and number, so every sheet row stands
                                ' alone. CashRowCount grows with it, so the removal step below
                                ' also takes this row.
                                DGV_DisplayExt.Rows.Add()
                                CashRowCount += 1

                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Transact_Month1
                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                Dim LedgerName_R1 As String = ""
                                Dim DebitCredit As String = ""
                                Try
                                    LedgerName_R1 = addrss.SelectSingleNode("LEDGERNAME").InnerText
                                    TransArrayLedgerList.Add(LedgerName_R1)
                                    DebitCredit = addrss.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName_R1

                                If DebitCredit.Contains("-") = True Then
                                    If DebitCredit.Contains("=") = True Then
                                        Dim value() = DebitCredit.Split("=")
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = value(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DebitCredit.Replace("-", "")
                                    End If
                                Else
                                    If DebitCredit.Contains("=") = True Then
                                        Dim value() = DebitCredit.Split("=")
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = value(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DebitCredit
                                    End If
                                End If
                            End If
                            ledgerank = ledgerank + 1
                        Next

                        Try
                            Dim LedgerList1 As System.Xml.XmlNodeList
                            ' All-ledger entries are the list named in the request's FETCH. They
                            ' continue the same ledgerank count, so ledgerank is 0 here only if
                            ' LEDGERENTRIES.LIST had no entries.
                            LedgerList1 = BK.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each addrss1 As System.Xml.XmlNode In LedgerList1
                                If ledgerank = 0 Then

                                    Dim LedgerName_R1 As String = ""
                                    Dim DebitCredit As String = ""
                                    Try
                                        LedgerName_R1 = addrss1.SelectSingleNode("LEDGERNAME").InnerText
                                        TransArrayLedgerList.Add(LedgerName_R1)
                                        DebitCredit = addrss1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName_R1

                                    If DebitCredit.Contains("-") = True Then
                                        If DebitCredit.Contains("=") = True Then
                                            Dim value() = DebitCredit.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = value(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DebitCredit.Replace("-", "")
                                        End If
                                    Else
                                        If DebitCredit.Contains("=") = True Then
                                            Dim value() = DebitCredit.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = value(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DebitCredit
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    CashRowCount += 1

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Transact_Month1
                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                    Dim LedgerName_R1 As String = ""
                                    Dim DebitCredit As String = ""
                                    Try
                                        LedgerName_R1 = addrss1.SelectSingleNode("LEDGERNAME").InnerText
                                        TransArrayLedgerList.Add(LedgerName_R1)
                                        DebitCredit = addrss1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName_R1

                                    If DebitCredit.Contains("-") = True Then
                                        If DebitCredit.Contains("=") = True Then
                                            Dim value() = DebitCredit.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = value(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DebitCredit.Replace("-", "")
                                        End If
                                    Else
                                        If DebitCredit.Contains("=") = True Then
                                            Dim value() = DebitCredit.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = value(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DebitCredit
                                        End If
                                    End If
                                End If
                                ledgerank = ledgerank + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            Dim LedgerList1 As System.Xml.XmlNodeList
                            ' Accounting allocations nested under inventory entries are added as
                            ' further ledger rows of the voucher. They use the same column layout
                            ' and the same Cash bookkeeping.
                            LedgerList1 = BK.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each addrss1 As System.Xml.XmlNode In LedgerList1
                                If ledgerank = 0 Then

                                    Dim LedgerName_R1 As String = ""
                                    Dim DebitCredit As String = ""
                                    Try
                                        LedgerName_R1 = addrss1.SelectSingleNode("LEDGERNAME").InnerText
                                        TransArrayLedgerList.Add(LedgerName_R1)
                                        DebitCredit = addrss1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName_R1

                                    If DebitCredit.Contains("-") = True Then
                                        If DebitCredit.Contains("=") = True Then
                                            Dim value() = DebitCredit.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = value(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DebitCredit.Replace("-", "")
                                        End If
                                    Else
                                        If DebitCredit.Contains("=") = True Then
                                            Dim value() = DebitCredit.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = value(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DebitCredit
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Add()
                                    CashRowCount += 1

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(0).Value = Transact_Month1
                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                    Dim LedgerName_R1 As String = ""
                                    Dim DebitCredit As String = ""
                                    Try
                                        LedgerName_R1 = addrss1.SelectSingleNode("LEDGERNAME").InnerText
                                        TransArrayLedgerList.Add(LedgerName_R1)
                                        DebitCredit = addrss1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName_R1

                                    If DebitCredit.Contains("-") = True Then
                                        If DebitCredit.Contains("=") = True Then
                                            Dim value() = DebitCredit.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = value(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(4).Value = DebitCredit.Replace("-", "")
                                        End If
                                    Else
                                        If DebitCredit.Contains("=") = True Then
                                            Dim value() = DebitCredit.Split("=")
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = value(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows.Item(DGV_DisplayExt.RowCount - 1).Cells(5).Value = DebitCredit
                                        End If
                                    End If
                                End If
                                ledgerank = ledgerank + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' A voucher is kept only if one of its entries has a ledger name
                            ' exactly equal to "Cash". ArrayList.Contains compares with Equals, so
                            ' case and spacing must match. Otherwise all of the voucher's rows are
                            ' removed.
                            If TransArrayLedgerList.Contains("Cash") = True Then
                            Else

                                ' The voucher's rows are the last CashRowCount rows of the grid,
                                ' because they were appended in sequence and no later voucher has
                                ' added rows yet. A voucher with no entries still has its base
                                ' row, which is removed because its name list is empty.
                                For i = 1 To CashRowCount
                                    DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.Rows.Count - 1)
                                Next


                            End If
                        Catch ex As Exception

                        End Try


                    Next
                Catch ex As Exception

                End Try
            Next

            ' After all ledgers, both amount columns are cleaned row by row so only digits and
            ' dots remain before the grid is copied to Excel.
            Try
                Dim kRow As Integer
                Dim DebitCredit As String
                For kRow = 0 To DGV_DisplayExt.Rows.Count - 1
                    ' A cell that was never written holds Nothing and is left untouched. For
                    ' example, column 4 of a row whose amount went to column 5.
                    If DGV_DisplayExt.Rows.Item(kRow).Cells(4).Value IsNot Nothing Then

                        DGV_DisplayExt.Rows.Item(kRow).Cells(4).Value = DGV_DisplayExt.Rows.Item(kRow).Cells(4).Value.ToString().Replace("-", "")

                        '-----------------------------------------------------------------
                        ' REMOVE NON-NUMERIC CHARACTERS
                        '-----------------------------------------------------------------
                        DebitCredit = CStr(DGV_DisplayExt.Rows.Item(kRow).Cells(4).Value)

                        If DebitCredit <> Nothing Then
                            ' IF DEBITCREDIT IS <> EMPTY
                            ' LOOP THROUGH EACH CHARACTER
                            For Each ch As Char In DebitCredit
                                ' For Each walks the original string while DebitCredit is
                                ' reassigned. Strings are immutable, so the reassignment does not
                                ' change the characters being walked. Each other character is
                                ' removed wherever it occurs: 1,234.50 becomes 1234.50, and a
                                ' currency sign followed by a space and 80 becomes 80.
                                Select Case ch
                                    Case "."c,
                                         "1"c,
                                         "2"c,
                                         "3"c,
                                         "4"c,
                                         "5"c,
                                         "6"c,
                                         "7"c,
                                         "8"c,
                                         "9"c,
                                         "0"c
                                        Continue For
                                    Case Else
                                        DebitCredit = DebitCredit.Replace(CStr(ch), String.Empty)
                                End Select
                            Next

                        End If
                        '-----------------------------------------------------------------
                        DGV_DisplayExt.Rows.Item(kRow).Cells(4).Value = DebitCredit
                    End If

                    If DGV_DisplayExt.Rows.Item(kRow).Cells(5).Value IsNot Nothing Then
                        ' Column 5 gets the same filter without a separate minus step, because
                        ' amounts containing "-" were routed to column 4.
                        DebitCredit = CStr(DGV_DisplayExt.Rows.Item(kRow).Cells(5).Value)
                        If DebitCredit <> Nothing Then
                            ' IF DEBITCREDIT IS <> EMPTY
                            ' LOOP THROUGH EACH CHARACTER
                            For Each ch As Char In DebitCredit
                                Select Case ch
                                    Case "."c,
                                         "1"c,
                                         "2"c,
                                         "3"c,
                                         "4"c,
                                         "5"c,
                                         "6"c,
                                         "7"c,
                                         "8"c,
                                         "9"c,
                                         "0"c
                                        Continue For
                                    Case Else
                                        DebitCredit = DebitCredit.Replace(CStr(ch), String.Empty)
                                End Select
                            Next

                        End If
                        '-----------------------------------------------------------------
                        DGV_DisplayExt.Rows.Item(kRow).Cells(5).Value = DebitCredit
                    End If
                Next
            Catch ex As Exception

            End Try

            ' This right-aligns the amount columns in the grid only. The sheet gets its own
            ' alignment after the paste.
            DGV_DisplayExt.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_DisplayExt.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            GlobalVariable1.GFName = "ExpensesThroughCash"
            ' If no rows were kept, a sheet stating that no records were found is added instead of
            ' data. The method then returns without the clipboard export.
            If DGV_DisplayExt.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Try
                    ' Worksheets.Add with After set to the active sheet inserts the new sheet
                    ' right after it and makes it active. Every later ActiveSheet call targets the
                    ' new sheet.
                    Dim t As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Try

                        ' The sheet name comes from GlobalVariable1.ListOfSheetNames. If naming
                        ' fails, the sheet keeps Excel's default name and the step continues.
                        SheetFileName = GlobalVariable1.ListOfSheetNames("ExpensesThroughCash")
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

                    Catch
                    End Try

                    ' A1:XFD1048576 spans every cell of an .xlsx worksheet, so the whole sheet is
                    ' selected and cleared. The bold set two lines below applies to this
                    ' selection, which is the entire sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Both Exit Sub paths in this branch return before EmpRow and the AutoFilter
                    ' step at the end of the method.
                    Exit Sub
                Catch ex As Exception

                End Try
                Exit Sub
            End If

            Dim ColCount As Integer
            ' The data sheet is added the same way, after the active sheet, and becomes the target
            ' of every ActiveSheet call below.
            Dim t1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try

                SheetFileName = GlobalVariable1.ListOfSheetNames("ExpensesThroughCash")
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName

            Catch
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            For ColCount = 0 To DGV_DisplayExt.Columns.Count - 1
                ' Row 1 receives the header text of each grid column, starting at column A. Grid
                ' column n lands in sheet column n + 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColCount + 1) = DGV_DisplayExt.Columns(ColCount).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim rng As Object = xlWorkSheet
            ' Missing.Value fills the optional second cell argument of Range, so this refers to A1
            ' alone, and its entire row is made bold.
            rng.Range("A1", misValue).EntireRow.Font.Bold = True
            With DGV_DisplayExt
                ' Header text is left out of the copy because row 1 already holds the headers.
                ' SelectAll followed by GetClipboardContent gives every cell as tab-separated
                ' columns and line-separated rows.
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                .SelectAll()
                Dim dataInClipboard As String = TryCast(.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                ' The text replaces whatever the system clipboard held, so that Excel's paste can
                ' split it into cells.
                Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)

            End With

            ' Pasting at A3 leaves row 2 empty between the headers and the data.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()

            Globals.ThisAddIn.Application.ActiveSheet.Paste

            rng = Nothing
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
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Each column is selected in turn because the width is read from, and written to,
            ' Selection. Columns wider than 80 after autofit are capped at 80 and set to wrap, so
            ' long names grow in height instead of width.
            For iticker = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iticker + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, iticker + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iticker + 1).select
            Next
            Try
                ' Column A, holding the date text, is right-aligned here, overriding the left
                ' alignment set earlier. Columns D, E and F, holding the voucher number and both
                ' amount columns, are right-aligned after it.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Try
                ' E and F are grid columns 4 and 5, the two amount columns. Excel's built-in Comma
                ' style shows them with thousands separators and two decimals.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            GlobalVariable1.EndProgressBar()
            Try
                ' The XML file loaded by the parse fallback is deleted once the sheet is built.
                ' The no-records branch returns before this step, so the file is left in place in
                ' that case.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception
            End Try
            Call GlobalVariable1.FreezeHeaderRow()
            Try
                GlobalVariable1.HormoniseColName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Redraw and alerts are switched back on here only when an exception escapes the main
            ' block. The steps after End Try still run afterwards.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Try
            ' EmpRow runs after both the normal path and this Catch, but not after any of the Exit
            ' Sub returns above.
            EmpRow()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' With A1 selected, AutoFilter called without arguments toggles the filter arrows for
            ' the data region around A1 on the active sheet.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
    End Sub

End Class
