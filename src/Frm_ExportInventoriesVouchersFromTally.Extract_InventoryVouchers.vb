' Fetches voucher data for each name in ListOfLedgers from the gateway, sending one XML request
' per ledger, and turns every VOUCHER in each reply into one or more rows of DGV_Display1: one row
' per ledger entry, all-ledger entry or inventory allocation. After all ledgers are read, it can
' add Parent and PrimaryGroup values from an ODBC ledger query, strips the amount cells down to
' digits and points, and pastes the grid into a new worksheet through the clipboard. Every later
' step works on ActiveSheet, so it depends on the new sheet staying active: unticked columns are
' deleted by header text, a filter is applied, the rows can be sorted and passed to the trendline
' helpers, and the sheet is renamed. Response_TallyRequest is called without arguments right after
' the RequestXML and gReSecFld fields are set, and fields such as Ledger, TotRowCnt, Ary_TotRowCnt
' and StockItemName carry state between this method and the helpers it calls.
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Net.Http
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports Microsoft.Office.Core
Imports System.Threading.Thread
Imports Microsoft.Win32
Imports WINCER_GRD
Imports WINCER_PF
Imports WINCER_Tab
Imports System.Linq
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches vouchers for each name in ListOfLedgers from the gateway, fills DGV_Display1 with
    ''' one row per entry, optionally adds parent and primary group over ODBC, and writes the rows
    ''' to a new worksheet.
    ''' </summary>
    Private Sub Extract_InventoryVouchers()

        ' Alerts and repainting are off while sheets are added, deleted and saved. The outer Catch
        ' turns both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Both are settings of the whole Excel application, not of one workbook, so every open
        ' workbook is affected while they are off.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' An exception that escapes the inner handlers jumps to the final Catch, which abandons
        ' the rest of the run; any sheet already added and any rows already in DGV_Display1 are
        ' left as they are.
        Try

            ' Only the date parts are compared, so the pickers' time of day has no effect. This
            ' check runs before the progress bar starts.
            If Dtp_StartDate1.Value.Date > Dtp_EndDate1.Value.Date Then
                ' Returning here happens before any list, grid row or sheet is touched, so the
                ' user can correct the dates and run again.
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' At least one of the three selection modes must be chosen.
            If Rb_Group.Checked = False And Rb_Ledger.Checked = False And Rb_Containing.Checked = False Then
                ' From here on, each validation exit calls EndProgressBar and returns before any
                ' request is sent or any grid row is added.
                EndProgressBar()
                MessageBox.Show("Please select at least one ledger", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' i is reused later by the ODBC matching loop and the amount cleanup loop; k and l
            ' serve only their own checklist.
            Dim i, k, l As Integer
            ' GrpSel, LedSel and ConSel are only appended to and counted in this method; the fetch
            ' loop below reads ListOfLedgers, not these lists.
            For i = 0 To Chk_Grpledger.Items.Count - 1
                If Chk_Grpledger.GetItemChecked(i) Then
                    ' Items are stored as their display text, so two checked items showing the
                    ' same text give two equal entries.
                    GrpSel.add(Chk_Grpledger.Items(i).ToString)
                End If
            Next
            ' Only the mode whose option is checked needs checked items.
            If Rb_Group.Checked = True And GrpSel.Count = 0 Then
                EndProgressBar()
                MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            For k = 0 To Chk_SelectLedger.Items.Count - 1
                If Chk_SelectLedger.GetItemChecked(k) Then
                    LedSel.add(Chk_SelectLedger.Items(k).ToString)
                End If
            Next
            If Rb_Ledger.Checked = True And LedSel.Count = 0 Then
                EndProgressBar()
                MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            For l = 0 To Chk_Containing.Items.Count - 1
                If Chk_Containing.GetItemChecked(l) Then
                    ConSel.add(Chk_Containing.Items(l).ToString)
                End If
            Next
            If Rb_Containing.Checked = True And ConSel.Count = 0 Then
                EndProgressBar()
                MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The bar starts only after every check above has passed, so none of the early exits
            ' leaves a bar running from this call.
            STartProgressBar()
            ' dt holds one ledger's response at a time and is set to Nothing again before each
            ' request, so a previous ledger's reply is never parsed twice.
            Dim dt As String = Nothing
            RequestXML = Nothing
            ' Ledgers are fetched one at a time in list order, one request each. Ledger is a
            ' field, so after the loop it holds the escaped form of the last name rather than the
            ' raw text from ListOfLedgers.
            For ledcount As Integer = 0 To ListOfLedgers.Count - 1 'For Each Ledger of ListofLedgers
                ' The raw name is taken afresh on every pass, so escaping done for the previous
                ' ledger never builds up on this one.
                Ledger = ListOfLedgers(ledcount).ToString
                ' Each check below runs in turn, so every listed character found in the name is
                ' handled.
                If Ledger.Contains("&") Then
                    Try
                        ' The ledger name is placed inside XML text, and a bare "&" would make the
                        ' request malformed.
                        Ledger = Ledger.Replace("&", "&amp;")
                    Catch ex As Exception
                    End Try
                End If
                ' This runs after the & step, so the & inside &apos; is not turned into &amp;.
                ' Moving it above the & step would send &amp;apos; and the request would carry the
                ' literal text &apos; instead of an apostrophe.
                If Ledger.Contains("'") Then
                    Try
                        ' An apostrophe is legal inside the double-quoted CHILDOF value, so it is
                        ' kept (as &apos;) and the request still names this ledger.
                        Ledger = Ledger.Replace("'", "&apos;")
                    Catch ex As Exception
                    End Try
                End If
                ' Because the quotes are dropped, a ledger whose real name contains a double quote
                ' is requested under a name without it.
                If Ledger.Contains(ControlChars.Quote) Then
                    Try
                        ' Double quotes are removed, not escaped, because CHILDOF wraps the name
                        ' in literal double quotes and an inner quote would end it early.
                        Ledger = Ledger.Replace(ControlChars.Quote, "")
                    Catch ex As Exception
                    End Try
                End If
                ' Only the uppercase and lowercase circumflex letters listed below are converted;
                ' any other non-ASCII character is placed in the request string unchanged.
                If Ledger.Contains("Â") Then
                    Try
                        ' Accented letters are sent as decimal XML character references of their
                        ' code point; for example, "Â" (U+00C2 = 194) becomes "&#194;".
                        Ledger = Ledger.Replace("Â", "&#194;")
                    Catch ex As Exception
                    End Try
                End If
                ' Code points above 255 are written the same way; Ĉ is U+0108, which is 264 in
                ' decimal.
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
                ' Ẑ is U+1E90, so its decimal reference has four digits, 7824.
                If Ledger.Contains("Ẑ") Then
                    Try
                        Ledger = Ledger.Replace("Ẑ", "&#7824;")
                    Catch ex As Exception
                    End Try
                End If
                ' Each lowercase number is its uppercase partner's plus 32 in the Latin-1 range (Â
                ' 194, â 226) and plus 1 for the others (Ĉ 264, ĉ 265; Ẑ 7824, ẑ 7825).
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
                ' A bare < would make the request ill-formed, like a bare &.
                Ledger = Ledger.Replace("<", "&lt;")

                'Start of Api call XML integration
                Try
                    ' When both source options are checked, the gateway branch wins because it is
                    ' tested first. Both requests ask for the same collection and fetch list and
                    ' differ only in the two date variables.
                    If Rb_TallyGateway1.Checked = True Then
                        ' The gateway option sends no SVFROMDATE/SVTODATE, so the date pickers are
                        ' not sent. CHILDOF becomes, for example, <CHILDOF>"Cash"</CHILDOF>.
                        ' RequestXML is assigned only when one of the two options is checked.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" + Ledger + """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom1.Checked = True Then
                        ' Dates are sent as day/month/year with no zero padding; for example, day
                        ' 5 of month 3 is sent as "5/3/" followed by the year.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate1.Value.Day & "/" & Dtp_StartDate1.Value.Month & "/" & Dtp_StartDate1.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate1.Value.Day & "/" & Dtp_EndDate1.Value.Month & "/" & Dtp_EndDate1.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" + Ledger + """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    Try
                        ' gReSecFld keeps the request text, which is later copied into ALgReSecFld
                        ' for the activity log.
                        gReSecFld = RequestXML
                    Catch ex As Exception
                    End Try

                    dt = Nothing
                    ' Response_TallyRequest is called with no arguments right after RequestXML and
                    ' gReSecFld have been set for this ledger.
                    dt = Response_TallyRequest()
                    ' If no text came back, Replace on Nothing throws, the empty Catch keeps dt as
                    ' Nothing, and the check further down skips this ledger.
                    Try
                        ' Every "?" in the response is removed, including any in ledger names or
                        ' narrations.
                        dt = dt.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure while building the request or calling the gateway ends the whole
                    ' run, not just this ledger.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                ' In VB, comparing a String to Nothing is also true for "", so an empty response
                ' is skipped like no response. Ledgers after this one are still fetched.
                If dt = Nothing Then
                    Continue For
                Else
                    Try
                        Dim input1 As String = dt
                        ' Encoded line breaks and &quot; are removed before parsing. Multi-line
                        ' narrations therefore arrive as one line, and quote marks in text are
                        ' dropped. "&#13;&#10;" comes first in the pattern so the pair is removed
                        ' as a unit.
                        Dim pattern1 As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                        Dim replacement1 As String = ""
                        Dim rgx1 As New Regex(pattern1, RegexOptions.Compiled)
                        ' Example: "Line one&#13;&#10;Line two" becomes "Line oneLine two", with
                        ' no space inserted where the break was.
                        Dim result1 As String = rgx1.Replace(input1, replacement1)
                        dt = result1
                    Catch ex As Exception
                    End Try

                    Try
                        ' U+0005 is not allowed as a literal character in XML 1.0, and Load would
                        ' reject the text if it were left in.
                        dt = dt.Replace("" & ChrW(5) & "", " ")
                    Catch ex As Exception
                    End Try
                End If
                ' A failure that escapes the inner Try blocks for this ledger, such as the
                ' fallback file failing to load, ends the whole run with a warning; rows already
                ' added stay in the grid and no sheet is created.
                Try
                    ' A fresh document is built for each ledger, so nodes from different responses
                    ' never mix.
                    Dim XMLDoc As New System.Xml.XmlDocument()
                    Try
                        ' If the string does not parse, the code loads the file that
                        ' GetNewXMLFile(dt) is expected to produce. That file is deleted near the
                        ' end of the run. If the file also fails to load, the Catch below ends the
                        ' whole run.
                        XMLDoc.Load(New StringReader(dt))
                    Catch ex As Exception
                        GetNewXMLFile(dt)
                        XMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' The path is absolute from the document root, so a reply whose root is not
                    ' ENVELOPE gives an empty list, and this ledger then adds no rows and shows no
                    ' message.
                    Dim NdCol As XmlNodeList = XMLDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each ND As XmlNode In NdCol
                        ' These are declared inside the loop and set to Nothing, so a field
                        ' missing from one voucher shows as empty instead of keeping the previous
                        ' voucher's value.
                        Dim VouchLedgDate As String = Nothing
                        Dim VouchType As String = Nothing
                        Dim VouchNumber As String = Nothing
                        Dim PartLedgName As String = Nothing
                        Dim Naration As String = Nothing
                        Dim Vouch_LedgDate As String = Nothing
                        Dim BasicPurchaseOrderNo As String = Nothing
                        Dim BasicOrderDate As String = Nothing
                        Dim VL_Date As String = Nothing
                        Try
                            ' Each field is read in its own Try. A missing element throws on
                            ' InnerText, which leaves that variable Nothing instead of dropping
                            ' the voucher.
                            VouchType = ND.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' Payroll and Attendance vouchers add no rows. The GoTo still passes
                            ' through the per-voucher reset at Exit2.
                            If VouchType = "Payroll" Or VouchType = "Attendance" Then
                                GoTo Exit2
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' DATE is expected as eight characters and is reformatted below; a
                            ' voucher without it gets an empty date cell in column 0.
                            VouchLedgDate = ND.SelectSingleNode("DATE").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            VouchNumber = ND.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            PartLedgName = ND.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            Naration = ND.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' SelectSingleNode returns the first match, so only the first order
                            ' list of a voucher supplies the order number and the order date.
                            BasicPurchaseOrderNo = ND.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            BasicOrderDate = ND.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' Expects YYYYMMDD: characters 0-3 are the year, 4-5 the month and 6-7
                            ' the day. The result is always "DD <month name> YYYY" from
                            ' getMonthName. The CDate value is overwritten on the next line, and
                            ' the Catch builds the same string when CDate rejects the value. When
                            ' the variable is Nothing or "", this block is skipped.
                            If BasicOrderDate IsNot Nothing AndAlso BasicOrderDate.Length >= 8 Then
                                ' Example: an order date whose characters 6-7 are "09" gives a
                                ' result that starts with "09", so the leading zero of the day is
                                ' kept.
                                VL_Date = CDate(BasicOrderDate.Substring(6, 2) & "/" & BasicOrderDate.Substring(4, 2) & "/" & BasicOrderDate.Substring(0, 4))
                                VL_Date = BasicOrderDate.Substring(6, 2) & " " & getMonthName(BasicOrderDate.Substring(4, 2)) & " " & BasicOrderDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            ' If this line itself throws, nothing here catches it, and the
                            ' exception reaches the per-ledger Catch, which ends the run.
                            VL_Date = BasicOrderDate.Substring(6, 2) & " " & getMonthName(BasicOrderDate.Substring(4, 2)) & " " & BasicOrderDate.Substring(0, 4)

                        End Try
                        Try
                            ' Same YYYYMMDD to "DD <month name> YYYY" conversion as above, applied
                            ' to the voucher date in column 0.
                            If VouchLedgDate IsNot Nothing AndAlso VouchLedgDate.Length >= 8 Then
                                Vouch_LedgDate = CDate(VouchLedgDate.Substring(6, 2) & "/" & VouchLedgDate.Substring(4, 2) & "/" & VouchLedgDate.Substring(0, 4))
                                Vouch_LedgDate = VouchLedgDate.Substring(6, 2) & " " & getMonthName(VouchLedgDate.Substring(4, 2)) & " " & VouchLedgDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            Vouch_LedgDate = VouchLedgDate.Substring(6, 2) & " " & getMonthName(VouchLedgDate.Substring(4, 2)) & " " & VouchLedgDate.Substring(0, 4)

                        End Try

                        ' Only LEDGERENTRIES.LIST elements directly under the voucher are taken;
                        ' their count, plus the counts of the two later lists, sets how many rows
                        ' the voucher gets.
                        Dim NdColChild As XmlNodeList = ND.SelectNodes("LEDGERENTRIES.LIST")


                        ' The first row of a voucher carries the header fields, including the
                        ' narration in column 12. Extra rows for the same voucher (added below)
                        ' repeat these fields except the narration.
                        DGV_Display1.Rows.Add()
                        ' TotRowCnt numbers the rows of the current voucher from 1, and each value
                        ' is also appended to Ary_TotRowCnt; a voucher with three rows leaves 1, 2
                        ' and 3 in the list until the reset at Exit2.
                        TotRowCnt = TotRowCnt + 1
                        Ary_TotRowCnt.Add(TotRowCnt)
                        ' Every cell write targets RowCount - 1, taken as the row just added.
                        ' Column map used throughout: 0 date, 1 ledger, 2 stock item, 3 quantity,
                        ' 4 units, 5 rate, 6 voucher type, 7 voucher number, 8 amounts with a
                        ' minus, 9 other amounts, 10 ledger again, 11 party, 12 narration, 13
                        ' order number, 14 order date, 15 parent, 16 primary group.
                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(0).Value = Vouch_LedgDate
                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(6).Value = VouchType
                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(7).Value = VouchNumber
                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(11).Value = PartLedgName
                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(12).Value = Naration
                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(13).Value = BasicPurchaseOrderNo
                        ' Column 14 gets the converted order date; it stays Nothing when the
                        ' voucher has no order list or the date has fewer than eight characters.
                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(14).Value = VL_Date

                        ' h counts entries for the current voucher and is shared by the
                        ' LEDGERENTRIES, ALLLEDGERENTRIES and ALLINVENTORYENTRIES loops. Only the
                        ' first entry (h = 0) fills the row added above; every later entry adds
                        ' its own row. For example, 2 ledger entries and 1 inventory allocation
                        ' give 3 rows.
                        Dim h As Integer = 0
                        ' If the voucher has no entries in any of the three lists, the header row
                        ' added above stays, with empty ledger and amount cells.
                        For Each NdChild As XmlNode In NdColChild
                            If h = 0 Then
                                Dim VL_LedgerName As String = ""
                                Dim VL_LedgerAmount As String = ""
                                ' If LEDGERNAME is missing, the throw happens before AMOUNT is
                                ' read, so both stay empty; the empty amount then goes to column 9
                                ' because it contains no minus sign.
                                Try
                                    VL_LedgerName = NdChild.SelectSingleNode("LEDGERNAME").InnerText
                                    VL_LedgerAmount = NdChild.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(1).Value = VL_LedgerName

                                ' Amounts containing "-" anywhere go to column 8 with the sign
                                ' removed; all others go to column 9. When the text has "=", only
                                ' the part after the first "=" is kept. For example, "x = -₹
                                ' 250.00" gives " 250.00".
                                If VL_LedgerAmount.Contains("-") Then
                                    If VL_LedgerAmount.Contains("=") Then
                                        ' With more than one "=", Split returns three or more
                                        ' parts and only the text between the first and second "="
                                        ' is kept.
                                        Dim arrsplit0 As String() = VL_LedgerAmount.Split("=")
                                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = arrsplit0(1).Replace("-₹ ", "")
                                    Else
                                        ' Example: "-1250.00" goes to column 8 as "1250.00".
                                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = VL_LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If VL_LedgerAmount.Contains("=") Then
                                        Dim arrsplit1 As String() = VL_LedgerAmount.Split("=")
                                        ' The removed text is a rupee sign with a space on each
                                        ' side, so a part of " ₹ 400.00" ends as "400.00".
                                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = arrsplit1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = VL_LedgerAmount
                                    End If

                                End If
                            Else
                                ' A new row is needed for each entry after the first. The voucher
                                ' header fields are copied in so that each row can be filtered on
                                ' its own.
                                DGV_Display1.Rows.Add()
                                ' Numbering continues from the header row, so the second entry of
                                ' a voucher records 2.
                                TotRowCnt = TotRowCnt + 1

                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(0).Value = Vouch_LedgDate
                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(6).Value = VouchType
                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(7).Value = VouchNumber
                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(11).Value = PartLedgName
                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(13).Value = BasicPurchaseOrderNo
                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(14).Value = VL_Date
                                Dim VL_LedgerName As String = ""
                                Dim VL_LedgerAmount As String = ""
                                Try
                                    VL_LedgerName = NdChild.SelectSingleNode("LEDGERNAME").InnerText
                                    VL_LedgerAmount = NdChild.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(1).Value = VL_LedgerName

                                If VL_LedgerAmount.Contains("-") Then
                                    If VL_LedgerAmount.Contains("=") Then
                                        Dim arrsplit2 As String() = VL_LedgerAmount.Split("=")
                                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = (arrsplit2(1).Replace("-₹ ", ""))
                                    Else
                                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = VL_LedgerAmount.Replace("-", "")
                                    End If
                                Else
                                    If VL_LedgerAmount.Contains("=") Then
                                        Dim arrsplit3 As String() = VL_LedgerAmount.Split("=")
                                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = arrsplit3(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = VL_LedgerAmount

                                    End If

                                End If

                            End If

                            ' h is not reset between the three entry loops, so an all-ledger or
                            ' inventory entry fills the header row only when no earlier loop has
                            ' used it.
                            h = h + 1
                        Next
                        ' An exception escaping this loop skips the remaining all-ledger entries
                        ' of the voucher; rows already added are kept, and the inventory section
                        ' still runs.
                        Try
                            ' Same row rule as LEDGERENTRIES, continuing the same h. The ledger
                            ' name is also put in column 10, and the stock fields come from the
                            ' first INVENTORYALLOCATIONS.LIST under the entry.
                            Dim NdAllLedEntryListChild As XmlNodeList = ND.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each NDAllLedEntriesListChild As XmlNode In NdAllLedEntryListChild
                                If h = 0 Then
                                    Dim VL_AllLedgerName As String = ""
                                    Dim VL_AllLedgerAmount As String = ""
                                    Dim VL_StockName As String = ""
                                    Dim VL_ActualQty As String = ""
                                    Dim VL_ActualQty1 As String = ""
                                    Dim VL_Rate As String = ""
                                    Dim VL_Units As String = ""
                                    Try
                                        VL_AllLedgerName = NDAllLedEntriesListChild.SelectSingleNode("LEDGERNAME").InnerText
                                        VL_AllLedgerAmount = NDAllLedEntriesListChild.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' The all-ledger entry fills column 1 and one amount cell by
                                    ' the same rules as a LEDGERENTRIES entry before its stock
                                    ' fields are read.
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(1).Value = VL_AllLedgerName
                                    If VL_AllLedgerAmount.Contains("-") Then
                                        If VL_AllLedgerAmount.Contains("=") Then
                                            Dim arrsplit4 As String() = VL_AllLedgerAmount.Split("=")
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = arrsplit4(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = VL_AllLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If VL_AllLedgerAmount.Contains("=") Then
                                            Dim arrsplit5 As String() = VL_AllLedgerAmount.Split("=")
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = arrsplit5(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = VL_AllLedgerAmount
                                        End If

                                    End If
                                    ' If INVENTORYALLOCATIONS.LIST is absent, the first read
                                    ' throws, so stock name, quantity and rate all stay empty, and
                                    ' StockItemName keeps any name read earlier in the same
                                    ' voucher.
                                    Try
                                        VL_StockName = NDAllLedEntriesListChild.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                        VL_ActualQty = NDAllLedEntriesListChild.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                        VL_Rate = NDAllLedEntriesListChild.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                        ' StockItemName holds the last stock name read for the
                                        ' current voucher and is cleared at Exit2.
                                        StockItemName = VL_StockName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ' The first number is taken with its decimal part, so a
                                        ' quantity of "12.5 Nos" gives "12.5" and a rate of "100.50"
                                        ' gives "100.50". Units are whatever remains after the
                                        ' numbers are removed, here " Nos" with its leading space.
                                        ' Any unit containing "Box" is shortened to "Box".
                                        VL_ActualQty1 = Regex.Match(VL_ActualQty, "\d+(?:\.\d+)?").Value.ToString()
                                        VL_Units = Regex.Replace(VL_ActualQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        VL_Rate = Regex.Match(VL_Rate, "\d+(?:\.\d+)?").Value.ToString()
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ' Example: "10 Box = 120 Nos" gives quantity 10 and unit
                                        ' text " Box =  Nos", which contains "Box" and is
                                        ' shortened to "Box".
                                        If VL_Units.Contains("Box") Then
                                            VL_Units = "Box"
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    ' Column 10 is written only by the all-ledger and inventory
                                    ' loops; rows from LEDGERENTRIES leave it empty.
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(10).Value = VL_AllLedgerName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(2).Value = VL_StockName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(3).Value = VL_ActualQty1
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(4).Value = VL_Units
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(5).Value = VL_Rate
                                Else
                                    ' Each later all-ledger entry gets its own row, with the
                                    ' voucher header fields copied in as in the LEDGERENTRIES
                                    ' loop.
                                    DGV_Display1.Rows.Add()
                                    TotRowCnt = TotRowCnt + 1

                                    Ary_TotRowCnt.Add(TotRowCnt)
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(0).Value = Vouch_LedgDate
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(6).Value = VouchType
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(7).Value = VouchNumber
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(11).Value = PartLedgName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(13).Value = BasicPurchaseOrderNo
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(14).Value = VL_Date
                                    Dim VL_AllLedgerName As String = ""
                                    Dim VL_AllLedgerAmount As String = ""
                                    Dim VL_StockName As String = ""
                                    Dim VL_ActualQty As String = ""
                                    Dim VL_ActualQty1 As String = ""
                                    Dim VL_Rate As String = ""
                                    Dim VL_Units As String = ""
                                    Try
                                        VL_AllLedgerName = NDAllLedEntriesListChild.SelectSingleNode("LEDGERNAME").InnerText
                                        VL_AllLedgerAmount = NDAllLedEntriesListChild.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(1).Value = VL_AllLedgerName

                                    If VL_AllLedgerAmount.Contains("-") Then
                                        If VL_AllLedgerAmount.Contains("=") Then
                                            Dim arrsplit6 As String() = VL_AllLedgerAmount.Split("=")
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = (arrsplit6(1).Replace("-₹ ", ""))
                                        Else
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = VL_AllLedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If VL_AllLedgerAmount.Contains("=") Then
                                            Dim arrsplit7 As String() = VL_AllLedgerAmount.Split("=")
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = arrsplit7(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = VL_AllLedgerAmount
                                        End If

                                    End If
                                    Try
                                        VL_StockName = NDAllLedEntriesListChild.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                        VL_ActualQty = NDAllLedEntriesListChild.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                        VL_Rate = NDAllLedEntriesListChild.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                        StockItemName = VL_StockName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        VL_ActualQty1 = Regex.Match(VL_ActualQty, "\d+(?:\.\d+)?").Value.ToString()
                                        VL_Units = Regex.Replace(VL_ActualQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        VL_Rate = Regex.Match(VL_Rate, "\d+(?:\.\d+)?").Value.ToString()
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If VL_Units.Contains("Box") Then
                                            VL_Units = "Box"
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(10).Value = VL_AllLedgerName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(2).Value = VL_StockName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(3).Value = VL_ActualQty1
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(4).Value = VL_Units
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(5).Value = VL_Rate
                                End If
                                h = h + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' Inventory entries and their accounting allocations are fetched as
                            ' two separate lists; a voucher without ALLINVENTORYENTRIES.LIST adds
                            ' nothing in this section.
                            Dim NdAllInventoryEntryListChild1 As XmlNodeList = ND.SelectNodes("ALLINVENTORYENTRIES.LIST")
                            ' Allocations are read flat across all inventory entries. Each one is
                            ' matched to the inventory entry that holds it in the loop below.
                            Dim NdAllInventoryEntryListChild As XmlNodeList = ND.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            Dim inv_cnt As Integer = 0
                            ' These values live outside the allocation loop and are refreshed when
                            ' the owning entry is found, which for each allocation selected by the
                            ' path above is its parent node.
                            Dim StkItem As String = ""
                            Dim ActualQty As String = ""
                            Dim VL_ActualQty1 As String = ""
                            Dim VL_Rate As String = ""
                            Dim Units As String = ""
                            ' The inner loop passes over the entries other than the one holding
                            ' this allocation and leaves after reading that one, so each
                            ' allocation gets the stock item, quantity and rate of its own entry.
                            For Each InvNd As XmlNode In NdAllInventoryEntryListChild
                                inv_cnt = inv_cnt + 1
                                Dim Start As Integer = 0
                                Dim End1 As Integer = NdAllInventoryEntryListChild1.Count - 1
                                For a As Integer = Start To End1
                                    ' IsNot compares object references, and both lists return the
                                    ' same node objects from XMLDoc, so this selects the one entry
                                    ' that owns the allocation. Example: with two entries holding
                                    ' one allocation each, the first allocation matches at a = 0,
                                    ' while the second skips a = 0 and matches at a = 1.
                                    If NdAllInventoryEntryListChild1.Item(a) IsNot InvNd.ParentNode Then Continue For
                                    StkItem = ""
                                    ActualQty = ""
                                    VL_Rate = ""
                                    Units = ""
                                    Try
                                        ' A missing STOCKITEMNAME throws before quantity and rate
                                        ' are read, so all three keep the empty values set just
                                        ' above.
                                        StkItem = NdAllInventoryEntryListChild1.Item(a).SelectSingleNode("STOCKITEMNAME").InnerText
                                        ActualQty = NdAllInventoryEntryListChild1.Item(a).SelectSingleNode("ACTUALQTY").InnerText
                                        VL_Rate = NdAllInventoryEntryListChild1.Item(a).SelectSingleNode("RATE").InnerText
                                        StockItemName = StkItem
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        VL_ActualQty1 = Regex.Match(ActualQty, "\d+(?:\.\d+)?").Value.ToString()
                                        Units = Regex.Replace(ActualQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        VL_Rate = Regex.Match(VL_Rate, "\d+(?:\.\d+)?").Value.ToString()
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If Units.Contains("Box") Then
                                            Units = "Box"
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Exit For
                                Next

                                ' For inventory rows, the ledger name comes from the accounting
                                ' allocation and is written to both column 1 and column 10.
                                If h = 0 Then
                                    Dim VL_LedgerName As String = ""
                                    Dim VL_LedgerAmount As String = ""
                                    Try
                                        ' InvNd is the accounting allocation, so the name and
                                        ' amount come from it; an entry with two allocations gives
                                        ' two rows that repeat the same stock item, quantity and
                                        ' rate.
                                        VL_LedgerName = InvNd.SelectSingleNode("LEDGERNAME").InnerText
                                        VL_LedgerAmount = InvNd.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(1).Value = VL_LedgerName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(10).Value = VL_LedgerName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(2).Value = StkItem
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(3).Value = VL_ActualQty1
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(4).Value = Units
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(5).Value = VL_Rate
                                    ' Same minus-sign and "=" handling as the LEDGERENTRIES rows,
                                    ' so inventory amounts also split between columns 8 and 9.
                                    If VL_LedgerAmount.Contains("-") Then
                                        If VL_LedgerAmount.Contains("=") Then
                                            Dim arrsplit0 As String() = VL_LedgerAmount.Split("=")
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = arrsplit0(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = VL_LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If VL_LedgerAmount.Contains("=") Then
                                            Dim arrsplit1 As String() = VL_LedgerAmount.Split("=")
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = arrsplit1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = VL_LedgerAmount
                                        End If

                                    End If
                                Else
                                    DGV_Display1.Rows.Add()
                                    TotRowCnt = TotRowCnt + 1
                                    Ary_TotRowCnt.Add(TotRowCnt)
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(0).Value = Vouch_LedgDate
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(6).Value = VouchType
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(7).Value = VouchNumber
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(11).Value = PartLedgName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(13).Value = BasicPurchaseOrderNo
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(14).Value = VL_Date
                                    Dim VL_LedgerName As String = ""
                                    Dim VL_LedgerAmount As String = ""
                                    Try
                                        VL_LedgerName = InvNd.SelectSingleNode("LEDGERNAME").InnerText
                                        VL_LedgerAmount = InvNd.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(1).Value = VL_LedgerName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(10).Value = VL_LedgerName
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(2).Value = StkItem
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(3).Value = VL_ActualQty1
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(4).Value = Units
                                    DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(5).Value = VL_Rate
                                    If VL_LedgerAmount.Contains("-") Then
                                        If VL_LedgerAmount.Contains("=") Then
                                            Dim arrsplit0 As String() = VL_LedgerAmount.Split("=")
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = arrsplit0(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(8).Value = VL_LedgerAmount.Replace("-", "")
                                        End If
                                    Else
                                        If VL_LedgerAmount.Contains("=") Then
                                            Dim arrsplit1 As String() = VL_LedgerAmount.Split("=")
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = arrsplit1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display1.Rows.Item(DGV_Display1.RowCount - 1).Cells(9).Value = VL_LedgerAmount
                                        End If

                                    End If
                                End If
                                h = h + 1
                            Next

                        Catch ex As Exception

                        End Try
' Per-voucher reset, reached both after the entries are read and through the skip above. TotRowCnt
' and Ary_TotRowCnt count rows of one voucher only.
Exit2:
                        'End of Api call ---------------------------------------------------------------------------------


                        StockItemName = ""
                        TotRowCnt = 0
                        Ary_TotRowCnt.Clear()
                    Next

                Catch ex As Exception
                    ' Rows already added stay in DGV_Display1, but the method returns before any
                    ' sheet is added or the activity log is written.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Globals.ThisAddIn.Application.ScreenUpdating = True

                    Exit Sub
                End Try
            Next

            ' Either box starts the query, and columns 15 and 16 are then both filled; a column
            ' the user did not tick is deleted from the sheet later by its header text.
            If Chk_Trans_Parent1.Checked = True Or Chk_Trans_PriGrp1.Checked = True Then
                ' Any failure here is silent, and the Parent and PrimaryGroup columns stay empty.
                Try
                    ' Starts as a connection with no connection string; it is replaced below only
                    ' when the process is 32 or 64 bit.
                    Dim MyCon As Odbc.OdbcConnection = New OdbcConnection
                    Dim LedgerDt As System.Data.DataTable = New System.Data.DataTable
                    Try
                        ' An ODBC DSN must match the process bitness, so a 32-bit Excel uses the
                        ' 32-bit DSN and a 64-bit Excel uses the 64-bit one. If IntPtr.Size is
                        ' neither 4 nor 8, the empty connection is left and Open fails.
                        If IntPtr.Size = 4 Then  '(i.e, the process is 32 bit)
                            MyCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") 'ODBC 32 bit
                        ElseIf IntPtr.Size = 8 Then  '(i.e, the process is 64 bit)
                            MyCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") 'ODBC 64 bit
                        End If
                    Catch ex As Exception
                    End Try

                    Dim CmdStr As String = ""
                    ' The column order sets the indices used below: drow(0) is the name, drow(1)
                    ' the parent and drow(2) the primary group.
                    CmdStr = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    ' Open sits outside the inner Try/Finally, so a failed Open skips both the
                    ' fill and Close and goes straight to the silent Catch.
                    MyCon.Open()
                    Try
                        Dim MyDa As Odbc.OdbcDataAdapter = New Odbc.OdbcDataAdapter(CmdStr, MyCon)

                        ' LedgerDt receives every ledger the query returns, not only the ones in
                        ' ListOfLedgers.
                        MyDa.Fill(LedgerDt)
                    Finally
                        MyCon.Close()
                    End Try
                    Dim drow As DataRow
                    ' Every ledger is compared with every grid row, so the work grows as ledgers
                    ' times rows. The match against column 1 ignores case.
                    For Each drow In LedgerDt.Rows
                        For i = 0 To DGV_Display1.RowCount - 1
                            ' LCase lowers both sides, so "CASH" matches "Cash". A name found in
                            ' several grid rows fills all of them, and if two result rows share a
                            ' name, the values of the later one remain.
                            If LCase(drow(0)) = LCase(DGV_Display1.Rows(i).Cells(1).Value) Then
                                DGV_Display1.Rows(i).Cells(15).Value = drow(1)
                                DGV_Display1.Rows(i).Cells(16).Value = drow(2)
                            End If
                        Next
                    Next

                Catch ex As Exception
                End Try
            End If

            Try
                ' Only digits and "." are kept in the amount cells, so "1,234.50" becomes
                ' "1234.50" and any currency text is dropped. The values stay strings until Excel
                ' converts them on paste.
                For i = 0 To DGV_Display1.Rows.Count - 1
                    If Not DGV_Display1.Rows(i).Cells(8).Value Is Nothing Then
                        DGV_Display1.Rows(i).Cells(8).Value = DGV_Display1.Rows(i).Cells(8).Value.ToString().Replace("-", "")
                        Dim CDR As String = Convert.ToString(DGV_Display1.Rows(i).Cells(8).Value)
                        ' An empty string compares equal to Nothing in VB, so an empty cell skips
                        ' the filter and is written back as an empty string.
                        If CDR <> Nothing Then
                            ' For Each walks the text as it was when the loop began, while each
                            ' non-digit character removes all of its copies from CDR at once.
                            ' Example: "Rs 1,234.50" loses "R", "s", the space and the comma, and
                            ' becomes "1234.50".
                            For Each numstr8 In CDR
                                Select Case numstr8
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."
                                    Case Else
                                        CDR = CDR.Replace(numstr8, String.Empty)
                                End Select
                            Next
                        End If
                        ' The filtered text is written back as a string even when nothing was
                        ' removed.
                        DGV_Display1.Rows(i).Cells(8).Value = CDR
                    End If
                    If Not DGV_Display1.Rows(i).Cells(9).Value Is Nothing Then
                        Dim CDR As String = Convert.ToString(DGV_Display1.Rows(i).Cells(9).Value)
                        If CDR <> Nothing Then
                            For Each numstr9 In CDR
                                Select Case numstr9
                                    Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."
                                    Case Else
                                        CDR = CDR.Replace(numstr9, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display1.Rows(i).Cells(9).Value = CDR
                    End If
                Next
            Catch ex As Exception
            End Try
            ' These alignments affect only the grid on the form; the sheet gets its own formatting
            ' after the paste.
            DGV_Display1.Columns.Item(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display1.Columns.Item(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Rb_Details1.Checked = True Then
                GFName = "InvTrans_Extract"
            End If
            ' GFName ends as "InvTrans_Extract" whether or not Rb_Details1 is checked.
            GFName = "InvTrans_Extract"
            Try
                Try
                    ' GetCompanyName runs before the log entry is assembled; any failure in it is
                    ' ignored.
                    GetCompanyName()
                Catch ex As Exception
                End Try

                ' The log records the workbook and sheet that were active before the new sheet is
                ' added.
                ALgReActualFuncName = GFName
                ' gReFirstFld is not assigned anywhere in this method, so the log takes whatever
                ' value it already holds.
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                Try
                    ' Each read is wrapped on its own, so when there is no active workbook the
                    ' field keeps its previous value and the other fields are still set.
                    ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                Catch ex As Exception
                End Try
                Try
                    ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                End Try
                Try
                    ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Catch ex As Exception
                End Try
                ALgReintFld = "Inventory-Transactions"
                ' TCAAT_AddTo_Table is called with 1 once all ALg and ActivityLog fields are set;
                ' a failure in it is ignored and the export continues.
                TCAAT_AddTo_Table(1)


            Catch ex As Exception
            End Try
            ' Both branches add a new sheet directly after the active one, which Excel then makes
            ' active, so all later ActiveSheet calls target it. A failed rename, for example a
            ' duplicate name or one over 31 characters, leaves Excel's default name.
            If DGV_Display1.RowCount = 0 Then
                ' With no rows, the sheet is still added and renamed, but no headers or data are
                ' written; "No Records Found" is placed in A1 further down.
                Dim XWorkSheet As Object
                XWorkSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim FrmName As String = GFName
                Try
                    ' If the lookup throws, the Catch skips the rename and the sheet keeps Excel's
                    ' default name.
                    Dim SheetName As String = ListOfSheetNames(FrmName)
                    ' The name is "Vch_" followed by the looked-up text; the same prefix is used
                    ' again in the final rename under the other key.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SheetName
                Catch ex As Exception
                End Try

            Else
                Dim XWorkSheet As Object
                XWorkSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim FrmName As String = GFName

                Try

                    Dim SheetName As String = ListOfSheetNames(FrmName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SheetName
                Catch ex As Exception
                End Try

                Try
                    ' Delimiters runs before the headers and the paste; any exception from it is
                    ' ignored.
                    Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 takes the grid header texts, and later steps look up columns by these
                ' exact names.
                For j As Integer = 0 To DGV_Display1.Columns.Count - 1
                    ' Header texts are written one cell at a time, from sheet column 1 up to the
                    ' grid's column count.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_Display1.Columns.Item(j).HeaderText.ToString
                Next
                Dim XlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With XlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The rows reach Excel through the Windows clipboard without headers. Whatever
                    ' the user had on the clipboard is replaced and then cleared.
                    DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' SelectAll is needed because GetClipboardContent returns only selected cells.
                    ' The Unicode text has tabs between cells and a line break after each row,
                    ' which Paste splits into columns and rows.
                    DGV_Display1.SelectAll()
                    Dim dataOut As String = TryCast(DGV_Display1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataOut, TextDataFormat.UnicodeText)
                    ' The paste target starts at A2 below the headers and ends at row RowCount +
                    ' 1; for example, 50 grid rows end at row 51.
                    .Range("A2:" & ConvertToLetter(DGV_Display1.ColumnCount) & DGV_Display1.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' releaseObject1 receives the local sheet reference once the paste is done; later
                ' steps reach the sheet again through ActiveSheet.
                releaseObject1(XlSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, freezing panes keeps row 1 in view while the user scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' AutoFit runs again because the header row has just been bolded and centred,
                ' which can change its width.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Columns wider than 80 after AutoFit are capped at 80 and set to wrap.
                For uis = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count - 1
                    ' The column count is evaluated once when the loop starts; each column is
                    ' selected in turn and its width is read through Selection.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, uis + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, uis + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, uis + 1).select
                Next
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Try
                    ' Column A (date) and columns D, E and F (quantity, units, rate) are
                    ' right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                Catch ex As Exception
                End Try
            End If
            ' FreezeHeaderRow runs for both the empty and the filled case.
            FreezeHeaderRow()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Scans header cells from column 20 down to 1 so that deleting a column never
                ' shifts a column that has not been checked yet. The grid has 17 columns, so 20
                ' covers all of them. Columns are found by header text, so renaming a grid header
                ' such as "Narration" or "Parent" stops that column from being removed.
                For count_year As Integer = 20 To 1 Step -1
                    ' Order columns are right-aligned here; the next block can still delete them
                    ' when Chk_OrderNo1 is not ticked.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, count_year).Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(count_year).Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, count_year).Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(count_year).Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                Next
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Example: if the Parent header is in column 16 and PrimaryGroup in column 17 and
                ' neither box is ticked, column 17 is deleted first and column 16 still holds
                ' Parent when the scan reaches it.
                For count_year As Integer = 20 To 1 Step -1
                    ' Within one pass several checks read column count_year in turn; after a
                    ' delete, that index holds the column that was to its right, which the scan
                    ' has already visited.
                    If Chk_Trans_PriGrp1.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, count_year).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(count_year).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                    End If
                    If Chk_Trans_Parent1.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, count_year).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(count_year).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    ' One checkbox controls both order columns, so OrderDate and OrderNo are kept
                    ' or removed together.
                    If Chk_OrderNo1.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, count_year).Value = "OrderDate" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(count_year).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, count_year).Value = "OrderNo" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(count_year).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    ' Narration and PartyName are removed when unticked even though the grid
                    ' filled them for every voucher.
                    If Chk_Narration1.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, count_year).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(count_year).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_PartyLedgerName1.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, count_year).Value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(count_year).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                Next


            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select
            ' The progress bar stops here, before the filter, the renaming and the optional
            ' trendline steps.
            EndProgressBar()
            Try
                ' Removes the fallback file written when the response could not be parsed from the
                ' string.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' AutoFilter is applied to the region around A1, which includes the header row.
                CType(Globals.ThisAddIn.Application.Range("A1"), Excel.Range).Select()
                ' Range.AutoFilter without arguments switches filtering on or off; the new sheet
                ' has no filter yet, so this call turns it on.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try

            Try
                ' Both helpers run after the filter and before the empty-result message; a failure
                ' in the first one skips the second.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                ' The sheet is still created when nothing was found, with a message in A1.
                If DGV_Display1.RowCount = 0 Then
                    ' In the empty case the header row was never written, so A1 holds only this
                    ' text.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception
            End Try

            '------------Trendline--------------
            If Chk_Trendlines1.Checked = True Then
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The active workbook is saved before the sort changes the row order.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save
                Dim SheetName_Trendline As String = Nothing
                ' The name is captured so that the sort can reach this sheet through Worksheets by
                ' name.
                SheetName_Trendline = Globals.ThisAddIn.Application.ActiveSheet.Name

                Dim iRowcnt As Integer
                iRowcnt = 0
                ' UsedRange starts at row 1 because of the header row, so its row count equals the
                ' last used row.
                iRowcnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim RangeSplitString As String = ""
                ' For a used range such as $A$1:$Q$51, the split below keeps "$Q$51", the part
                ' after the last colon; with a single-cell range there is no colon and the whole
                ' address is kept.
                RangeSplitString = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim RangeSplitString2() As String = RangeSplitString.Split(":")
                Dim RangeSplitStringSelect As String = ""
                ' Length - 1 picks the last part of the split, which is the bottom-right corner of
                ' the used range.
                RangeSplitStringSelect = RangeSplitString2(RangeSplitString2.Length - 1)
                RangeSplitStringSelect = RemoveAlpha(RangeSplitStringSelect)

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & RangeSplitStringSelect & "" & iRowcnt & "").Select
                    ' Existing sort fields are cleared so that only the two keys added next apply.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName_Trendline & "").Sort.SortFields.Clear()
                    ' Rows are sorted by column B (ledger name) and then by column A (date),
                    ' ascending. Only columns after B can be deleted above, so B still holds the
                    ' ledger name here.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName_Trendline & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & iRowcnt & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName_Trendline & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & iRowcnt & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetName_Trendline & "").Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & RangeSplitStringSelect & "" & iRowcnt & ""))
                        ' Header is xlNo because the sort range starts at row 2, below the header
                        ' row.
                        .Header = XlYesNoGuess.xlNo
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        ' Apply sorts rows 2 to iRowcnt, from column A to the column named by
                        ' RangeSplitStringSelect.
                        .Apply
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Catch ex As Exception
                End Try
            End If

            Try
                ' EmpRow, TL_DeleteColumn and TL_BlankColumn run whether or not trendlines were
                ' requested; a failure in one skips the rest of this block, including the
                ' trendline steps.
                EmpRow()
                TL_DeleteColumn()
                TL_BlankColumn()

                ' TCAAT_TrendlineStatus is set to "True" regardless of Chk_Trendlines1.
                TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines1.Checked = True Then
                    Try
                        DB_TrendLines()

                        ' The name is read after DB_TrendLines returns, so it is whichever sheet
                        ' is active at that point.
                        TrendLine_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                        ' The two status flags are strings compared with "True", not Booleans.
                        If DB_Trendline_ParentStatus = "True" Or DB_Trendline_PrimaryGroupStatus = "True" Then
                            Add_ParentAndPrimaryGroup()
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try

            ' Del_EmpCol runs only when trendlines are off.
            If Chk_Trendlines1.Checked = True Then
            Else
                Del_EmpCol()
            End If
            Try
                ' The sheet is renamed again under a different key. If this rename fails, the
                ' earlier name stays.
                Dim FrmName As String = ListOfSheetNames("Ext_Invt_Vouchers")
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & FrmName
            Catch ex As Exception
            End Try
            ' A1 is selected last, so the sheet is left with its top-left cell active.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Sub
        End Try

    End Sub
End Class
