' Turns a voucher export from the ledger server into a worksheet. The method checks the period
' dates, builds an XML collection request and takes the response text. It strips characters that
' would stop parsing and loads the text into an XmlDocument, falling back to a file when direct
' loading fails. Each voucher becomes one or more DataGridView rows, and the shared fields
' TotRowCnt, Ary_TotRowCnt and StockItemName decide per voucher whether its rows keep their values
' or are blanked. Parents and primary groups can be added over ODBC before the grid is pasted
' through the clipboard into a new sheet, formatted, trimmed of unchecked columns and replaced by
' a copy of its visible rows.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlHAlign
Imports Microsoft.Office.Interop.Excel.XlCellType
Imports Microsoft.Win32
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches vouchers from Tally, fills DGV_Display with one row per ledger or inventory entry,
    ''' and writes the grid to a new sheet. Cell layout: 0 date, 1 ledger, 2 stock item, 3 quantity,
    ''' 4 unit, 5 rate, 6 voucher type, 7 voucher number, 8 negative amount, 9 other amount, 10
    ''' ledger on inventory paths, 11 party, 12 narration, 13 order number, 14 order date, 15
    ''' parent, 16 primary group.
    ''' </summary>
    Private Sub TestCode()
        ' Alerts and screen updates stay off for the run and are turned back on at the end or in
        ' the outer Catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' The outer Try catches whatever the inner handlers let through. Its Catch at the end
        ' restores alerts and screen updates and stops the progress bar, so a failure in the sheet
        ' steps does not leave Excel frozen.
        Try
            ' Only the date parts are compared, so the time of day in the pickers does not matter.
            If Dtp_StartDate.Value.Date <= Dtp_EndDate.Value.Date Then
            Else
                ' Exit Sub skips the restore at the end of the method, so both Excel settings are
                ' turned back on here before leaving.
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' The progress bar starts only after the date check passes, so the early exit above
            ' has no bar to stop.
            STartProgressBar()

            Dim Response As String = Nothing

            ' RequestXML is not declared in this method, so it outlives a run. Clearing it keeps
            ' an earlier run's request text out of this one.
            RequestXML = Nothing

            Try

                ' The two requests differ only in the static variables: this one sends the export
                ' format alone, the custom one adds the period. The collection name, object type
                ' and fetched fields are the same in both.
                If Rb_TallyGateway.Checked = True Then
                    ' This request carries no SVFROMDATE or SVTODATE, so the picker dates are not
                    ' sent in this branch. If neither option is checked, RequestXML stays Nothing.
                    RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Collection</TYPE>" & "<ID>List of All Sales Vouchers</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & "<TYPE>Voucher</TYPE>" & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH>" & "</COLLECTION>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then
                    ' Day and month are joined without zero padding, so day 5 of month 3 is sent
                    ' as 5/3/ followed by the four-digit year. The order is always day, month,
                    ' year, whatever the machine's date format is.
                    RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" &
                "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Collection</TYPE>" & "<ID>List of All Sales Vouchers</ID>" & "</HEADER>" &
                "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE>" &
                "<SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE>" &
                "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" &
                 "<TYPE>Voucher</TYPE>" & "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH>" & "</COLLECTION>" &
                "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
                End If

                Try
                    ' The request is kept in gReSecFld so that it can be copied to ALgReSecFld for
                    ' the activity log.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try

                ' Response is cleared before the call so that a failing Response_TallyRequest
                ' leaves Nothing rather than an older value. The failure itself falls to the
                ' connection Catch below.
                Response = Nothing
                Response = Response_TallyRequest()

                Try
                    ' Every question mark is removed from the response. If Response is Nothing,
                    ' Replace throws, the empty Catch swallows it, and the Nothing check further
                    ' down ends the run.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace takes no arguments and its result is not used, so it cannot
                    ' change Response. Any effect it has is on state outside this method.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Ends here without parsing when building the request or reading the response
                ' fails.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' mystokkensLiv only carries the response into the regex step; nothing reads it after
            ' that.
            Dim mystokkensLiv As String = Nothing
            Dim Single_Node1 As XmlNode
            Dim DatePart, VchNo, PartyLedName, Narration, Order_No, OrderDatePart As String
            Dim Order_Date, Vcntype As String

            ' In VB, comparing a String to Nothing with = is also true for "", so an empty
            ' response ends here too.
            If Response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                ' If the regex step throws, Response keeps the text from before it, so parsing
                ' still proceeds with the entities in place.
                mystokkensLiv = Response
                ' Encoded line breaks and &quot; are removed before parsing, so names and
                ' narrations come out on one line without quote entities.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;",
                       RegexOptions.Compiled)
                ' The entities are removed, not replaced with a space, so "Line one&#13;&#10;Line
                ' two" becomes "Line oneLine two". Adjacent words from separate lines are joined.
                Dim result As String = regex.Replace(mystokkensLiv, "")
                Response = result
            Catch ex As Exception

            End Try
            Try
                ' ChrW(5) is a control character that XML 1.0 does not allow. Replacing it keeps
                ' dd.Load from rejecting the document.
                Response = Response.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim dd As New XmlDocument
                Try
                    ' If the text still does not parse, the response is passed to GetNewXMLFile
                    ' and the document is then read from test_Db.XML. That file is deleted near
                    ' the end of this method.
                    dd.Load(New StringReader(Response))
                Catch ex As Exception
                    ' GetNewXMLFile is given the cleaned response text. The Load call that follows
                    ' expects the file it reads to exist afterwards.
                    GetNewXMLFile(Response)

                    ' If this second Load also fails, the exception reaches the Catch that closes
                    ' the voucher pass, which shows the message and ends the method.
                    dd.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim Zenlarel As XmlNodeList
                ' The path is absolute from the root. A response whose root is not ENVELOPE yields
                ' an empty list, no rows are added, and the sheet later shows "No Records Found".
                Zenlarel = dd.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' All voucher-level fields are reset to Nothing at the top of each pass, so a
                ' field missing from this voucher never shows the value of the previous one.
                For Each Single_Node1 In Zenlarel
                    DatePart = Nothing
                    VchNo = Nothing
                    PartyLedName = Nothing
                    Narration = Nothing
                    Order_No = Nothing
                    OrderDatePart = Nothing
                    Order_Date = Nothing
                    Vcntype = Nothing
                    ' Each field has its own Try, so one missing child node leaves only that field
                    ' empty and the rest are still read.
                    Try
                        ' A voucher without VOUCHERTYPENAME keeps Vcntype as Nothing and is not
                        ' skipped.
                        Vcntype = Single_Node1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' A Nothing Vcntype compares as an empty string here, so the comparison
                        ' does not throw for vouchers without a type.
                        If Vcntype = "Payroll" Or Vcntype = "Attendance" Then
                            GoTo next_vch
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' DATE is kept as raw text here and only turned into display form further
                        ' down. A missing node leaves DatePart Nothing.
                        DatePart = Single_Node1.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VchNo = Single_Node1.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        PartyLedName = Single_Node1.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Narration = Single_Node1.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' SelectSingleNode returns the first match, so only the first order in
                        ' INVOICEORDERLIST.LIST is shown. A missing node makes InnerText throw on
                        ' Nothing, and the empty Catch leaves the field Nothing.
                        Order_No = Single_Node1.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        OrderDatePart = Single_Node1.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        ' An empty or Nothing order date skips the whole block, and Order_Date
                        ' then stays Nothing, leaving cell 14 blank.
                        If OrderDatePart IsNot Nothing AndAlso OrderDatePart <> "" Then
                            ' Order dates are yyyymmdd: characters 6-7 are the day, 4-5 the month
                            ' and 0-3 the year. The CDate result is overwritten at once, so that
                            ' call only tests the parts, and the Catch builds the same text when
                            ' the test fails. A value shorter than eight characters throws again
                            ' inside the Catch. That ends the whole voucher pass in the outer
                            ' handler.
                            Order_Date = CDate(OrderDatePart.Substring(6, 2) & "/" & OrderDatePart.Substring(4, 2) & "/" & OrderDatePart.Substring(0, 4))
                            ' getMonthName receives the two month digits with any leading zero,
                            ' and its result sits between the day digits and the year, separated
                            ' by spaces.
                            Order_Date = OrderDatePart.Substring(6, 2) & " " & getMonthName(OrderDatePart.Substring(4, 2)) & " " & OrderDatePart.Substring(0, 4)

                        End If
                    Catch ex As Exception
                        Order_Date = OrderDatePart.Substring(6, 2) & " " & getMonthName(OrderDatePart.Substring(4, 2)) & " " & OrderDatePart.Substring(0, 4)

                    End Try

                    ' dpc stays Nothing when the voucher has no DATE, so cell 0 is empty on every
                    ' row of that voucher.
                    Dim dpc As String = Nothing

                    Try
                        If DatePart IsNot Nothing AndAlso DatePart <> "" Then

                            ' Same yyyymmdd layout and fallback as the order date above.
                            dpc = CDate(DatePart.Substring(6, 2) & "/" & DatePart.Substring(4, 2) & "/" & DatePart.Substring(0, 4))
                            dpc = DatePart.Substring(6, 2) & " " & getMonthName(DatePart.Substring(4, 2)) & " " & DatePart.Substring(0, 4)

                        End If
                    Catch ex As Exception
                        dpc = DatePart.Substring(6, 2) & " " & getMonthName(DatePart.Substring(4, 2)) & " " & DatePart.Substring(0, 4)

                    End Try


                    Dim Ledger_Entries_List_Nodes As XmlNodeList

                    ' Only direct LEDGERENTRIES.LIST children of the voucher are read. An empty
                    ' list adds nothing beyond the first row added below.
                    Ledger_Entries_List_Nodes = Single_Node1.SelectNodes("LEDGERENTRIES.LIST")

                    ' Cell 12, the narration, is written only on this first row of a voucher.
                    DGV_Display.Rows.Add()
                    ' TotRowCnt counts rows added for the current voucher only, and Ary_TotRowCnt
                    ' records each count in turn: 1 for the first row, 2 for the second, and so
                    ' on.
                    TotRowCnt = TotRowCnt + 1
                    Ary_TotRowCnt.Add(TotRowCnt)
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = dpc
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vcntype
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = VchNo
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = PartyLedName
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = Narration
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Order_No
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = Order_Date
                    ' Newcnt is shared by this loop and the two that follow. The first entry of
                    ' any kind fills the row added above, and every later entry adds its own row.
                    ' So when ledger entries exist, all-ledger and inventory entries always go on
                    ' new rows.
                    Dim Newcnt As Integer = 0
                    ' The first entry writes into the row added just above, which already carries
                    ' the voucher-level cells and the narration.
                    For Each LED_Single_Node As XmlNode In Ledger_Entries_List_Nodes
                        If Newcnt = 0 Then
                            Dim LedName As String = ""
                            Dim Amnt As String = ""

                            Try
                                ' Both reads share one Try. If LEDGERNAME is missing, AMOUNT is
                                ' not read either and both stay "". If only AMOUNT is missing, the
                                ' ledger name is kept and the amount stays "".
                                LedName = LED_Single_Node.SelectSingleNode("LEDGERNAME").InnerText
                                Amnt = LED_Single_Node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            ' A missing LEDGERNAME writes "" into cell 1, so the ODBC lookup later
                            ' finds no match for that row.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedName


                            ' Amounts with a minus sign go to cell 8 and all others to cell 9,
                            ' with the sign removed. Where the text holds "=", only the part after
                            ' the first "=" is kept and the currency marker is stripped. A missing
                            ' AMOUNT leaves "", which lands in cell 9.
                            If Amnt.Contains("-") Then
                                If Amnt.Contains("=") Then
                                    ' Split cuts at every "=", and b(1) is the text between the
                                    ' first and second of them. Anything after a second "=" is
                                    ' dropped.
                                    Dim b As String() = Amnt.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = b(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Amnt.Replace("-", "")
                                End If
                            Else
                                If Amnt.Contains("=") Then
                                    Dim b As String() = Amnt.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = b(1).Replace(" ₹ ", "")
                                Else
                                    ' An amount such as "1,500.00" lands here unchanged. The
                                    ' cleanup pass after parsing strips the comma, giving
                                    ' "1500.00".
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Amnt
                                End If
                            End If
                        Else

                            ' Later entries get a fresh row with the voucher-level cells repeated,
                            ' but not the narration in cell 12, so the narration appears once per
                            ' voucher.
                            DGV_Display.Rows.Add()
                            TotRowCnt = TotRowCnt + 1
                            Ary_TotRowCnt.Add(TotRowCnt)
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = dpc
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vcntype
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = VchNo
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = PartyLedName
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Order_No
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = Order_Date


                            ' The same reads and sign handling as the first-entry branch, now
                            ' applied to the row just added.
                            Dim LedName As String = ""
                            Dim Amnt As String = ""

                            Try
                                LedName = LED_Single_Node.SelectSingleNode("LEDGERNAME").InnerText
                                Amnt = LED_Single_Node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedName


                            If Amnt.Contains("-") Then
                                If Amnt.Contains("=") Then
                                    Dim b As String() = Amnt.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = b(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Amnt.Replace("-", "")
                                End If
                            Else
                                If Amnt.Contains("=") Then
                                    Dim b As String() = Amnt.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = b(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Amnt
                                End If
                            End If

                        End If

                        ' Newcnt is incremented once per entry whichever branch ran, so only the
                        ' very first entry of the voucher, of any kind, reuses the initial row.
                        Newcnt = Newcnt + 1
                    Next

                    Try


                        Dim ALed_Entries_List_Nodes As XmlNodeList

                        ' These nodes carry both ledger data and, under INVENTORYALLOCATIONS.LIST,
                        ' stock item data. The rows built from them fill the inventory cells 2 to
                        ' 5 as well as the ledger cells.
                        ALed_Entries_List_Nodes = Single_Node1.SelectNodes("ALLLEDGERENTRIES.LIST")

                        For Each ALED_Single_Node As XmlNode In ALed_Entries_List_Nodes
                            If Newcnt = 0 Then
                                ' Every local starts as "", so missing nodes give blank cells
                                ' rather than Nothing, and the string calls below do not throw.
                                Dim LedName As String = "", AMnt As String = "", inv_stockName As String = "", actualQty As String = "", Units As String = "", rate As String = "", actualQty_New As String = ""
                                Try
                                    LedName = ALED_Single_Node.SelectSingleNode("LEDGERNAME").InnerText
                                    AMnt = ALED_Single_Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                ' Cell 1 is written before the inventory reads, so the ledger name
                                ' is kept even when the allocation reads below fail.
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedName


                                If AMnt.Contains("-") Then
                                    If AMnt.Contains("=") Then
                                        Dim b As String() = AMnt.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = b(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = AMnt.Replace("-", "")
                                    End If
                                Else
                                    If AMnt.Contains("=") Then
                                        Dim b As String() = AMnt.Split("=")

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = b(1).Replace(" ₹ ", "")

                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = AMnt
                                    End If
                                End If


                                Try
                                    ' Only the first INVENTORYALLOCATIONS.LIST of the entry is
                                    ' read. The three reads share a Try, so a missing
                                    ' STOCKITEMNAME skips quantity and rate and also skips the
                                    ' StockItemName update. StockItemName then keeps the value
                                    ' from an earlier allocation of the same voucher.
                                    inv_stockName = ALED_Single_Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    actualQty = ALED_Single_Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    rate = ALED_Single_Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    ' Only an exact match on the item name sets StockItemName. Any
                                    ' other item clears it, which marks the voucher's rows for
                                    ' blanking unless a later allocation sets it again.
                                    If inv_stockName = "Assembled PIV" Then
                                        StockItemName = inv_stockName
                                    Else
                                        StockItemName = ""
                                    End If

                                Catch ex As Exception

                                End Try
                                Try


                                    ' Only the first number is kept, with its decimal part. A
                                    ' quantity of "12.5 Nos" gives 12.5, and a rate of "250.75/Nos"
                                    ' gives 250.75. The unit is what is left after every number is
                                    ' removed, here " Nos".
                                    actualQty_New = System.Text.RegularExpressions.Regex.Match(actualQty, "\d+(?:\.\d+)?").Value.ToString
                                    Units = System.Text.RegularExpressions.Regex.Replace(actualQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    ' Only the first run of digits with an optional decimal part
                                    ' is kept, and a comma ends the run. A rate of "1,250.00/Nos"
                                    ' gives "1", and a quantity of "1,200 Nos" gives "1" with the
                                    ' unit ", Nos". Text with no digits gives "".
                                    rate = System.Text.RegularExpressions.Regex.Match(rate, "\d+(?:\.\d+)?").Value.ToString

                                Catch ex As Exception
                                End Try
                                Try
                                    ' Any unit text containing "Box" is reduced to exactly "Box".
                                    If Units.Contains("Box") = True Then
                                        Units = "Box"
                                    End If

                                Catch ex As Exception

                                End Try
                                ' On inventory rows the ledger name is also written to cell 10,
                                ' next to the copy in cell 1 that the ODBC lookup matches on.
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = LedName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = inv_stockName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = actualQty_New
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Units
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = rate
                            Else

                                ' Later all-ledger entries, or any all-ledger entry when
                                ' LEDGERENTRIES.LIST already filled the first row, each get a new
                                ' row with the voucher-level cells repeated.
                                DGV_Display.Rows.Add()
                                TotRowCnt = TotRowCnt + 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = dpc
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vcntype
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = VchNo
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = PartyLedName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Order_No
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = Order_Date


                                ' The reads, sign handling, inventory parsing and "Box" rule
                                ' repeat those of the first-entry branch, applied to the row just
                                ' added.
                                Dim LedName As String = "", AMnt As String = "", inv_stockName As String = "", actualQty As String = "", Units As String = "", rate As String = "", actualQty_New As String = ""
                                Try
                                    LedName = ALED_Single_Node.SelectSingleNode("LEDGERNAME").InnerText
                                    AMnt = ALED_Single_Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedName


                                If AMnt.Contains("-") Then
                                    If AMnt.Contains("=") Then
                                        Dim b As String() = AMnt.Split("=")

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = b(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = AMnt.Replace("-", "")
                                    End If
                                Else
                                    If AMnt.Contains("=") Then
                                        Dim b As String() = AMnt.Split("=")

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = b(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = AMnt
                                    End If
                                End If


                                Try
                                    inv_stockName = ALED_Single_Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    actualQty = ALED_Single_Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    rate = ALED_Single_Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText

                                    If inv_stockName = "Assembled PIV" Then
                                        StockItemName = inv_stockName
                                    Else
                                        StockItemName = ""
                                    End If
                                Catch ex As Exception

                                End Try
                                Try


                                    actualQty_New = System.Text.RegularExpressions.Regex.Match(actualQty, "\d+(?:\.\d+)?").Value.ToString
                                    Units = System.Text.RegularExpressions.Regex.Replace(actualQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    rate = System.Text.RegularExpressions.Regex.Match(rate, "\d+(?:\.\d+)?").Value.ToString

                                Catch ex As Exception
                                End Try
                                Try
                                    If Units.Contains("Box") = True Then
                                        Units = "Box"
                                    End If

                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = LedName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = inv_stockName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = actualQty_New
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Units
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = rate
                            End If


                            ' The same shared counter as the ledger loop, so inventory entries
                            ' further down also land on new rows.
                            Newcnt = Newcnt + 1
                        Next
                    Catch ex As Exception

                    End Try

                    Dim INV_ALed_Entries_List_Nodes As XmlNodeList
                    Dim INV_AccAlloc_Entries_List_Nodes As XmlNodeList
                    Dim x As Integer = 0

                    Dim TrExpStockItemName As String = ""
                    Dim TrExpActQty As String = ""
                    Dim TrExpActQty_New As String = ""
                    Dim TrExpUnit As String = ""
                    Dim TrExpRate As String = ""

                    Try
                        ' The entry list is kept so that each accounting allocation can be traced
                        ' back to the inventory entry holding it, which supplies the stock item,
                        ' quantity and rate.
                        INV_ALed_Entries_List_Nodes = Single_Node1.SelectNodes("ALLINVENTORYENTRIES.LIST")
                        ' This XPath flattens the allocations of all inventory entries into one
                        ' list in document order. x therefore counts allocations across the whole
                        ' voucher, not per entry.
                        INV_AccAlloc_Entries_List_Nodes = Single_Node1.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                        x = 0

                        ' One row is produced per accounting allocation, not per inventory entry.
                        ' An entry with two allocations gives two rows that repeat the same stock
                        ' item, quantity and rate.
                        For Each INV_ALED_Single_Node As XmlNode In INV_AccAlloc_Entries_List_Nodes

                            ' x is raised before use, so Item(x - 1) below is the allocation of
                            ' this pass: 1 - 1 = 0 on the first pass, 1 on the second.
                            x = x + 1
                            ' Entries other than the one holding this allocation are passed
                            ' over, and because of Exit For this inner loop reads only that one.
                            Dim k1 As Integer = 0
                            ' k1 is always 0, so the search starts from the first entry on every
                            ' allocation. The work grows with entries times allocations.
                            For k = k1 To INV_ALed_Entries_List_Nodes.Count - 1
                                ' IsNot compares object identity, so the match is the exact
                                ' XmlNode that owns this allocation, not one with equal content.
                                If INV_ALed_Entries_List_Nodes(k) IsNot INV_ALED_Single_Node.ParentNode Then Continue For
                                ' The text fields are cleared for each allocation. If the reads
                                ' below fail, the regex step turns the empty quantity into an
                                ' empty number and unit.
                                TrExpStockItemName = ""
                                TrExpActQty = ""
                                TrExpUnit = ""
                                TrExpRate = ""
                                Try
                                    TrExpStockItemName = INV_ALed_Entries_List_Nodes(k).SelectSingleNode("STOCKITEMNAME").InnerText
                                    TrExpActQty = INV_ALed_Entries_List_Nodes(k).SelectSingleNode("ACTUALQTY").InnerText
                                    TrExpRate = INV_ALed_Entries_List_Nodes(k).SelectSingleNode("RATE").InnerText
                                    If TrExpStockItemName = "Assembled PIV" Then
                                        StockItemName = TrExpStockItemName
                                    Else
                                        StockItemName = ""
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    TrExpActQty_New = System.Text.RegularExpressions.Regex.Match(TrExpActQty, "\d+(?:\.\d+)?").Value.ToString
                                    TrExpUnit = System.Text.RegularExpressions.Regex.Replace(TrExpActQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    TrExpRate = System.Text.RegularExpressions.Regex.Match(TrExpRate, "\d+(?:\.\d+)?").Value.ToString

                                Catch ex As Exception
                                End Try
                                Try
                                    If TrExpUnit.Contains("Box") = True Then
                                        TrExpUnit = "Box"
                                    End If

                                Catch ex As Exception

                                End Try
                                Exit For
                            Next
                            ' Newcnt is still 0 only when the voucher had neither
                            ' LEDGERENTRIES.LIST nor ALLLEDGERENTRIES.LIST nodes. The allocation
                            ' then fills the voucher's first row.
                            If Newcnt = 0 Then
                                Dim LedName As String = "", AccAmnt As String = ""
                                Try
                                    ' Item(x - 1) is the allocation of the current For Each pass.
                                    LedName = INV_AccAlloc_Entries_List_Nodes.Item(x - 1).SelectSingleNode("LEDGERNAME").InnerText

                                    AccAmnt = INV_AccAlloc_Entries_List_Nodes.Item(x - 1).SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                ' The allocation's ledger goes into both cell 1 and cell 10. Cell
                                ' 1 is the one matched by the parent and primary-group lookup.
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = LedName

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TrExpStockItemName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = TrExpActQty_New
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TrExpUnit
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TrExpRate

                                If AccAmnt.Contains("-") Then
                                    If AccAmnt.Contains("=") Then
                                        Dim b As String() = AccAmnt.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = b(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = AccAmnt.Replace("-", "")
                                    End If
                                Else
                                    If AccAmnt.Contains("=") Then
                                        Dim b As String() = AccAmnt.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = b(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = AccAmnt
                                    End If
                                End If


                            Else

                                ' Every further allocation adds its own row with the voucher-level
                                ' cells repeated. It does not repeat the narration.
                                DGV_Display.Rows.Add()
                                TotRowCnt = TotRowCnt + 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = dpc
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vcntype
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = VchNo
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = PartyLedName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Order_No
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = Order_Date


                                Dim LedName As String = "", AMnt As String = ""
                                Try
                                    ' These are the same allocation reads as in the first-row
                                    ' branch, taken from the allocation of this pass.
                                    LedName = INV_AccAlloc_Entries_List_Nodes.Item(x - 1).SelectSingleNode("LEDGERNAME").InnerText
                                    AMnt = INV_AccAlloc_Entries_List_Nodes.Item(x - 1).SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = LedName

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TrExpStockItemName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = TrExpActQty_New
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TrExpUnit
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TrExpRate

                                If AMnt.Contains("-") Then
                                    If AMnt.Contains("=") Then
                                        Dim b As String() = AMnt.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = b(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = AMnt.Replace("-", "")
                                    End If
                                Else
                                    If AMnt.Contains("=") Then
                                        Dim b As String() = AMnt.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = b(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = AMnt
                                    End If
                                End If


                            End If
                            ' The counter rises here as well, so a voucher with only inventory
                            ' entries puts its first allocation on the initial row and each later
                            ' one on a new row.
                            Newcnt = Newcnt + 1
                        Next
                    Catch ex As Exception
                    End Try
' Payroll and Attendance vouchers jump here before any row is added for them.
next_vch:
                    Try
                        ' A voucher's rows are kept only when StockItemName equals "Assembled
                        ' PIV". Each inventory allocation that is read overwrites StockItemName,
                        ' so the last one read for the voucher decides.
                        If StockItemName = "" Then

                            ' When StockItemName is not "", this loop is skipped and the voucher's
                            ' rows keep their values.
                            For i As Integer = 0 To Ary_TotRowCnt.Count - 1
                                Dim GetIndex As Object = Ary_TotRowCnt(i)

                                ' Ary_TotRowCnt holds 1, 2, … n for the n rows added for this
                                ' voucher, so RowCount minus each value walks back over exactly
                                ' those rows. For n = 3 it blanks rows RowCount-1, RowCount-2 and
                                ' RowCount-3. The rows are emptied, not removed, so they stay in
                                ' the grid and are pasted as blank lines.
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(0).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(1).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(2).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(3).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(4).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(5).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(6).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(7).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(8).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(9).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(10).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(11).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(12).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(13).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(14).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(15).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - GetIndex).Cells(16).Value = ""

                            Next

                        End If

                    Catch ex As Exception

                    End Try
                    ' Clearing StockItemName here keeps a voucher whose inventory reads all fail
                    ' from inheriting the previous voucher's value.
                    StockItemName = ""

                    ' Both counters must be reset for each voucher, or the blanking pass above
                    ' would reach rows of earlier vouchers.
                    TotRowCnt = 0
                    Ary_TotRowCnt.Clear()
                Next
            Catch ex As Exception

                ' A failure anywhere in the voucher pass stops all later steps. Rows already added
                ' stay in the grid but are never pasted.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            ' Or evaluates both checkboxes, and either one is enough to run the lookup. Both cells
            ' 15 and 16 are filled whichever box was ticked.
            If Chk_Trans_Parent.Checked = True Or Chk_Trans_PriGrp.Checked = True Then
                Try
                    Dim cn As New Odbc.OdbcConnection
                    Dim dtTable As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN
                        ' has to match the process bitness. If neither branch runs, cn has no
                        ' connection string and Open throws into the silent Catch. Parent and
                        ' PrimaryGroup then stay empty.
                        If IntPtr.Size = 4 Then
                            ' The two DSNs differ only in name. Both use port 9000 and the same
                            ' driver and server settings.
                            cn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;" & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            cn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;" & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If

                    Catch ex As Exception

                    End Try

                    Dim MySQLeee As String = ""
                    MySQLeee =
                     "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' Open sits outside the inner Try. A failed connection goes straight to the
                    ' silent Catch below, and the grid stays without parents and groups.
                    cn.Open()
                    Try
                        Dim daT As Odbc.OdbcDataAdapter
                        daT = New Odbc.OdbcDataAdapter(MySQLeee, cn)
                        ' Finally closes the connection even when Fill throws. The exception then
                        ' still leaves through the silent outer Catch.
                        daT.Fill(dtTable)
                    Finally
                        cn.Close()
                    End Try
                    ' Item(0), Item(1) and Item(2) follow the order of the SELECT list: name,
                    ' parent, primary group.
                    For Each dr As DataRow In dtTable.Rows

                        For z As Integer = 0 To DGV_Display.RowCount - 1
                            With dr
                                ' Ledger names are matched against cell 1 without regard to case,
                                ' and cells 15 and 16 receive Parent and PrimaryGroup. Every
                                ' ledger is compared with every grid row, so the cost grows as
                                ' ledgers times rows.
                                If LCase(dr.Item(0)) = LCase(DGV_Display.Rows(z).Cells(1).Value) Then

                                    DGV_Display.Rows(z).Cells(15).Value = dr.Item(1)
                                    DGV_Display.Rows(z).Cells(16).Value = dr.Item(2)
                                End If
                            End With
                        Next
                    Next
                Catch ex As Exception
                End Try

            End If

            Try
                For j As Integer = 0 To DGV_Display.Rows.Count - 1
                    ' For example, "-₹ 1,500.00" first loses its minus, giving "₹ 1,500.00", and
                    ' the character filter then leaves "1500.00". Rows blanked per voucher hold
                    ' "", which the Nothing check lets through unchanged.
                    If Not DGV_Display.Rows(j).Cells(8).Value Is Nothing Then
                        DGV_Display.Rows(j).Cells(8).Value = DGV_Display.Rows(j).Cells(8).Value.ToString.Replace("-", "")
                        Dim Temp As String = DGV_Display.Rows(j).Cells(8).Value
                        If Temp <> Nothing Then
                            ' For Each walks the string as it was when the loop began, while
                            ' Replace removes every copy of a rejected character at once. The
                            ' result holds only digits and points.
                            For Each item In Temp
                                If Not (item = "."c OrElse (item >= "0"c AndAlso item <= "9"c)) Then
                                    Temp = Temp.Replace(item, String.Empty)
                                End If
                            Next
                        End If
                        DGV_Display.Rows(j).Cells(8).Value = Temp

                    End If


                    ' Cell 9 has no minus step. Any minus would still be dropped by the digit
                    ' filter, since "-" is neither a digit nor ".".
                    If Not DGV_Display.Rows(j).Cells(9).Value Is Nothing Then
                        Dim Temp As String = DGV_Display.Rows(j).Cells(9).Value
                        If Temp <> Nothing Then
                            For Each item In Temp
                                If Not (item = "."c OrElse (item >= "0"c AndAlso item <= "9"c)) Then
                                    Temp = Temp.Replace(item, String.Empty)
                                End If
                            Next
                        End If
                        DGV_Display.Rows(j).Cells(9).Value = Temp
                    End If

                Next
            Catch ex As Exception
            End Try

            ' Right alignment applies to the grid columns for the two amount cells. It does not
            ' carry over to the sheet, which is aligned separately below.
            DGV_Display.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            If Rb_Details.Checked = True Then
                GFName = "SalesRegisterInventory_Details"
            End If
            ' GFName is the base for the new sheet's name and also the function name recorded for
            ' the activity log.
            GFName = "Inventory_Transaction"

            Try
                Try
                    GetCompanyName()

                Catch ex As Exception

                End Try

                ' The activity-log fields are taken from gReFirstFld and gReSecFld. The latter
                ' holds this run's request XML.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld

                Try
                    ' The workbook and sheet names are read before the new sheet is added, so the
                    ' log records the sheet that was active when the export began.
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

                TCAAT_AddTo_Table(1)


            Catch ex As Exception

            End Try


            ' An empty grid still gets a new named sheet. The "No Records Found" text is written
            ' further down.
            If DGV_Display.RowCount = 0 Then
                ' Worksheets.Add makes the new sheet active, and the later ActiveSheet calls all
                ' act on it. If ListOfSheetNames or the rename fails, the sheet keeps the name
                ' Excel gave it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GFNameEnd As String = GFName
                Try
                    Dim shtName As String = ListOfSheetNames(GFNameEnd)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = shtName
                Catch

                End Try
            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GFNameEnd As String = GFName
                Try
                    ' The rename uses whatever ListOfSheetNames returns for GFName. The name is
                    ' changed again further down when the visible cells are copied.
                    Dim shtName As String = ListOfSheetNames(GFNameEnd)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = shtName
                Catch

                End Try

                Try
                    Delimiters()

                Catch ex As Exception

                End Try
                For colCnt As Integer = 0 To DGV_Display.Columns.Count - 1
                    ' The headers come from the grid's column HeaderText. The deletion loop
                    ' further down finds columns by these exact texts.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCnt + 1) = DGV_Display.Columns(colCnt).HeaderText.ToString
                Next

                Dim Ap_Sheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim Ap_Range As Object = Ap_Sheet
                ' Range("A1").EntireRow bolds the whole header row, not just A1.
                Ap_Range.Range("A1", misValue).EntireRow.Font.Bold = True
                ' Header text is left out of the copy, so the headers written above are not pasted
                ' a second time.
                DGV_Display.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' Every cell is selected because GetClipboardContent returns only selected cells.
                ' Rows blanked per voucher are included as empty lines.
                DGV_Display.SelectAll()

                ' The grid reaches the sheet through the clipboard as tab-separated Unicode text
                ' without headers. Anything the user had on the clipboard is replaced and then
                ' cleared.
                Dim dataObj As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The user's clipboard content is replaced here and not put back after the paste.
                Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)


                ' The paste starts at A2, under the headers, and ends at row RowCount + 1.
                Ap_Range.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                ' Paste acts on the selection made on the line above.
                Ap_Range.Paste()
                Clipboard.Clear()

                Ap_Range = Nothing
                ' Ap_Range is cleared first, and then the sheet reference is handed to
                ' releaseObject1.
                releaseObject1(Ap_Sheet)
                ' ColorIndex 33 is an entry in Excel's default colour palette.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                ' This first autofit lets the alignment and width steps below work on columns
                ' already sized to the pasted text.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' UsedRange covers the headers and every pasted row. The header row is then
                ' re-centred separately below.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes so that the header row is the one frozen.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim idx As Object
                ' idx runs over the columns of the used range. Each column is selected in turn so
                ' that its width can be read through Selection.
                For idx = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, idx + 1).entirecolumn.select
                    ' After autofit, columns wider than 80 are capped at 80 and set to wrap.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, idx + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, idx + 1).select
                Next

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                ' Selecting A1 leaves the sheet at the top after the column selections above.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Try

                    ' Columns A, D, E and F hold date, quantity, unit and rate. Right alignment
                    ' here overrides the left alignment set above.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try

            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Header text must match exactly, for example "OrderDate".
                For i As Integer = 20 To 1 Step -1
                    ' Each matching column is right-aligned. Nothing is done when the header text
                    ' differs, so a renamed header keeps the earlier alignment.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight

                    End If

                Next

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns are checked from 20 down to 1 so that deleting one does not shift the
                ' indexes still to be checked. 20 covers the 17 grid columns. Header text must
                ' match exactly.
                For i As Integer = 20 To 1 Step -1
                    ' Each column index is checked against every unticked option, and the
                    ' deletions match on header text alone.
                    If Chk_Trans_PriGrp.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_Trans_Parent.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_OrderNo.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "OrderDate" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "OrderNo" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                    If Chk_Narration.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_PartyLedgerName.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                Next

            Catch ex As Exception

            End Try
            ' Application.Cells refers to the active sheet, so this selects A1 on the newly built
            ' sheet.
            Globals.ThisAddIn.Application.Cells(1, 1).select

            EndProgressBar()

            Try
                ' Removes the fallback file written for unparsable responses, so the next run does
                ' not read stale data.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    ' Deleting the file at the end means a leftover file from this run cannot be
                    ' loaded by the next run's fallback.
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter called with no arguments on a selection switches filtering on or off
                ' for the region around A1.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                If DGV_Display.RowCount = 0 Then
                    ' For an empty grid, only the message is written and no header row is pasted,
                    ' because the paste block ran only when rows existed.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Try
                EmpRow()

                TL_DeleteColumn()
                TL_BlankColumn()
                TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines.Checked = True Then
                    Try
                        Dim obj As New Frm_Trendline
                        obj.ShowDialog()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try
            ' Del_EmpCol is called only when trendlines were not requested.
            If Chk_Trendlines.Checked = True Then

            Else
                Del_EmpCol()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Closing the form does not end this method; the filtering below still runs against
            ' the active sheet.
            Me.Close()

            Dim c As String
            Try
                ' c holds the used range address, for example $A$1:$Q$41, and is used as the range
                ' for the filter.
                c = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' Field 3 is the third column of the used range. As long as no column to its left
                ' was removed, that is the stock item from cell 2. Only rows with a value there
                ' stay visible, which hides the rows blanked per voucher.
                Globals.ThisAddIn.Application.ActiveSheet.Range("" & c & "").AutoFilter(Field:=3, Criteria1:="<>")
                Dim shtName1 As String
                Try
                    shtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim shtName2 As String
                    ' If the sheet were named Inventory_Transaction, the copy would be named
                    ' Inventory_Transaction_EC, which is 24 characters long and passes the
                    ' 31-character check.
                    shtName2 = shtName1.Replace("$", "")
                    shtName2 = shtName2 & "_EC"
                    ' Excel limits sheet names to 31 characters.
                    If shtName2.Length > 31 Then
                        shtName2 = "ExtractVisibleCells"
                    End If
                    ' The name is passed through ListOfSheetNames once more before the new sheet
                    ' takes it.
                    shtName2 = ListOfSheetNames(shtName2)

                    ' The visible cells are copied to a new sheet, the filtered sheet is deleted
                    ' and the copy takes its name. The final sheet therefore holds no hidden rows.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(xlCellTypeVisible).Copy
                    ' The copy sheet is placed right after the filtered sheet and becomes active,
                    ' so the Paste that follows lands on it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(shtName1))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste
                    Globals.ThisAddIn.Application.ActiveSheet.Name = shtName2

                    ' Setting CutCopyMode to False ends the copy mode Excel is in after the Copy
                    ' above.
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Try

                        ' With DisplayAlerts off, deleting the sheet raises no confirmation
                        ' prompt.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' After the filtered sheet is deleted, its name is free and the copy takes
                        ' it over. Later references by that name reach the copy.
                        Globals.ThisAddIn.Application.Sheets(shtName1).Delete
                        Globals.ThisAddIn.Application.Sheets(shtName2).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Name = shtName1

                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try


            Catch ex As Exception

            End Try
            ' Normal completion restores both settings here, matching the restore in the outer
            ' Catch.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Failures not handled further up end here. Alerts and screen updates are restored
            ' before the message is shown.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK,
                          MessageBoxIcon.Information)
            EndProgressBar()
        End Try


    End Sub

End Class
