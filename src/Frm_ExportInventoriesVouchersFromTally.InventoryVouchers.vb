' Pulls vouchers from an accounting server as XML, turns each one into rows of the DGV_Display
' grid, and copies that grid into a new Excel worksheet. The request text is built from the radio
' buttons and date pickers, and the reply is cleaned so XmlDocument can parse it. Each voucher
' node is then flattened into one row per ledger entry or accounting allocation, repeating the
' voucher's date, type, number, party and order fields on each row. An optional ODBC query then
' fills each row's ledger parent and primary group. Amounts are reduced to digits and dots, with
' the sign kept only by the column they sit in. The grid travels to the sheet through the
' clipboard, and the sheet is then formatted, trimmed of unticked optional columns, logged and
' renamed.
Imports System.Data.Odbc
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits Form

    ''' <summary>
    ''' Runs the whole export in one pass, with the grid as the staging area between parsing and the
    ''' worksheet. Paths that leave with Exit Sub after the progress bar starts call EndProgressBar
    ''' themselves. Exit Sub inside a Try that has no Finally skips the final call at the bottom.
    ''' </summary>
    Private Sub InventoryVouchers()
        ' Both are switched off before any sheet work, so the many Select, Delete and rename calls
        ' below run without redraws or confirmation prompts.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so equal start and end dates pass. The check runs
            ' before the progress bar starts, so leaving here needs no EndProgressBar. It also
            ' applies in gateway mode, even though that request sends no dates.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            STartProgressBar()
            Dim TrVocF As String = Nothing
            RequestXML = Nothing
            Try
                ' The gateway form sends no SVFROMDATE or SVTODATE, so the date pickers do not
                ' bound what comes back. If neither radio button is checked, RequestXML stays
                ' Nothing.
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are joined from Day, Month and Year without zero padding, day first,
                    ' so 5 April 2023 goes out as 5/4/2023.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Try
                    ' The request text is kept in gReSecFld, which is later copied into
                    ' ALgReSecFld for the activity log.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                TrVocF = Nothing
                ' The reply text is the only input to the parsing below. If the call throws, the
                ' handler at the end of this block reports a connection error and leaves.
                TrVocF = Response_TallyRequest()
                Try
                    ' This removes every question mark anywhere in the reply, including ones
                    ' inside names and narrations. The Try absorbs a Nothing reply.
                    TrVocF = TrVocF.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' This is the failure path for building or sending the request: it stops the
                ' progress bar, turns screen updating back on, shows the error text and leaves.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' VB string comparison treats Nothing and "" as equal, so an empty reply also ends the
            ' routine here, with no message.
            If TrVocF = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim ASS As String = TrVocF
                ' Encoded line breaks and &quot; are dropped before parsing, so multi-line
                ' narrations come out on one line and quote characters disappear from values.
                Dim cleanRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = cleanRegex.Replace(ASS, "")
                TrVocF = result
            Catch ex As Exception
            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so XmlDocument
                ' would reject the text. It is turned into a space before loading.
                TrVocF = TrVocF.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim TrGodXD As New XmlDocument
                Try
                    ' The reply is parsed straight from memory first. On any parse error, the text
                    ' is handed to GetNewXMLFile and the document is loaded from test_Db.XML under
                    ' pfFolderPath, the same file deleted near the end. If that load also fails,
                    ' the exception reaches the handler around the voucher loop.
                    TrGodXD.Load(New StringReader(TrVocF))
                Catch ex As Exception
                    GetNewXMLFile(TrVocF)
                    TrGodXD.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' The XPath is absolute, so only VOUCHER elements at exactly this path are read.
                ' With no matches the loop does not run and the grid gets no rows, which later
                ' leads to the No Records Found sheet.
                Dim TrvochNode As XmlNodeList = TrGodXD.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                For Each vocRes As XmlNode In TrvochNode
                    ' These are declared inside the loop and start as Nothing, so a field missing
                    ' from one voucher stays empty instead of carrying over from the previous
                    ' voucher.
                    Dim tdbvodt As String = Nothing
                    Dim tdvotyp As String = Nothing
                    Dim tdvono As String = Nothing
                    Dim tdpn As String = Nothing
                    Dim tdnn As String = Nothing
                    Dim inbvodt As String = Nothing
                    Dim tdnod As String = Nothing
                    Dim tdnoty As String = Nothing
                    Dim tdnot As String = Nothing
                    Try
                        ' SelectSingleNode returns Nothing when the child is absent, and
                        ' .InnerText on that throws. Each lookup therefore sits in its own Try, so
                        ' one missing field leaves only that variable Nothing.
                        tdvotyp = vocRes.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' Payroll and Attendance vouchers produce no rows at all. The jump lands
                        ' on the per-voucher reset at JP, so their counters are still cleared.
                        If tdvotyp = "Payroll" Or tdvotyp = "Attendance" Then
                            GoTo JP
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        tdbvodt = vocRes.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        tdvono = vocRes.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        tdpn = vocRes.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        tdnn = vocRes.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' SelectSingleNode takes the first match, so only the first
                        ' INVOICEORDERLIST.LIST of a voucher supplies the order number and order
                        ' date.
                        tdnod = vocRes.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        tdnoty = vocRes.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' The order date is read as yyyymmdd. For example, "20230415" gives
                        ' CDate("15/04/2023"), and that result is overwritten at once with "15 " &
                        ' getMonthName("04") & " 2023". The Catch builds the same text, so a CDate
                        ' failure, such as under a month-first culture, only changes which line
                        ' produces it. A value shorter than eight characters makes Substring throw
                        ' inside the Catch, and that escapes to the handler around the voucher
                        ' loop.
                        If tdnoty IsNot Nothing And tdnoty <> "" Then
                            tdnot = CDate(tdnoty.Substring(6, 2) & "/" & tdnoty.Substring(4, 2) & "/" & tdnoty.Substring(0, 4))
                            tdnot = tdnoty.Substring(6, 2) & " " & getMonthName(tdnoty.Substring(4, 2)) & " " & tdnoty.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        tdnot = tdnoty.Substring(6, 2) & " " & getMonthName(tdnoty.Substring(4, 2)) & " " & tdnoty.Substring(0, 4)
                    End Try
                    Try
                        ' The voucher date uses the same yyyymmdd rule as the order date. The
                        ' resulting text goes into column 0 of every row this voucher produces.
                        If tdbvodt IsNot Nothing And tdbvodt <> "" Then
                            inbvodt = CDate(tdbvodt.Substring(6, 2) & "/" & tdbvodt.Substring(4, 2) & "/" & tdbvodt.Substring(0, 4))
                            inbvodt = tdbvodt.Substring(6, 2) & " " & getMonthName(tdbvodt.Substring(4, 2)) & " " & tdbvodt.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        inbvodt = tdbvodt.Substring(6, 2) & " " & getMonthName(tdbvodt.Substring(4, 2)) & " " & tdbvodt.Substring(0, 4)
                    End Try

                    Dim vl1Node As XmlNodeList = vocRes.SelectNodes("LEDGERENTRIES.LIST")
                    ' Each voucher first gets one row holding its own fields. The first entry
                    ' found in any of the three entry lists fills that row's ledger and amount
                    ' cells, and each later entry adds a new row.
                    DGV_Display.Rows.Add()
                    ' TotRowCnt and Ary_TotRowCnt count the rows of the current voucher only.
                    ' After three rows, TotRowCnt is 3 and the list holds 1, 2, 3. Both are
                    ' cleared at JP.
                    TotRowCnt = TotRowCnt + 1
                    Ary_TotRowCnt.Add(TotRowCnt)
                    ' Column 0 is the date, 6 the voucher type, 7 the number, 11 the party, 12 the
                    ' narration, 13 the order number and 14 the order date. The entry loops fill 1
                    ' with the ledger, 8 or 9 with the amount, 2 to 5 with stock item, quantity,
                    ' unit and rate, and 10 with the ledger again. ODBC fills 15 and 16.
                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(0).Value = inbvodt
                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(6).Value = tdvotyp
                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(7).Value = tdvono
                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(11).Value = tdpn
                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(12).Value = tdnn
                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(13).Value = tdnod
                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(14).Value = tdnot
                    ' xyCnt is never reset between the three entry lists. Only the voucher's very
                    ' first entry shares the header row, even when it comes from the second or
                    ' third list.
                    Dim xyCnt As Integer = 0
                    For Each vl11Node As XmlNode In vl1Node
                        If xyCnt = 0 Then
                            Dim tdvl1nnm As String = ""
                            Dim tdllvlcy2 As String = ""

                            Try
                                ' Both reads share one Try, so a missing LEDGERNAME also leaves
                                ' AMOUNT unread as "". An empty amount falls through to the last
                                ' branch and puts "" in column 9.
                                tdvl1nnm = vl11Node.SelectSingleNode("LEDGERNAME").InnerText
                                tdllvlcy2 = vl11Node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = tdvl1nnm
                            ' A minus sign anywhere sends the amount to column 8; anything else
                            ' goes to column 9. With an "=", only the text after the first "=" is
                            ' kept. For example, "-20.00 = -₹ 1,640.00" becomes " 1,640.00", and
                            ' the later digit filter turns that into "1640.00".
                            If tdllvlcy2.Contains("-") Then
                                If tdllvlcy2.Contains("=") Then
                                    Dim square As String = tdllvlcy2
                                    Dim number As String() = square.Split(New Char() {"="c})
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = number(1).Replace("-₹ ", "")
                                Else
                                    ' With no "=", only the minus signs are removed here. The
                                    ' commas and other symbols are stripped later by the
                                    ' digit-only pass.
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = tdllvlcy2.Replace("-", "")
                                End If
                            ElseIf tdllvlcy2.Contains("=") Then
                                Dim square As String = tdllvlcy2
                                Dim number As String() = square.Split(New Char() {"="c})
                                ' On the positive side, "20.00 = ₹ 1,640.00" splits to " ₹
                                ' 1,640.00", and removing " ₹ " leaves "1,640.00". Any other
                                ' spacing around the sign is still removed by the later digit-only
                                ' pass.
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = number(1).Replace(" ₹ ", "")
                            Else
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = tdllvlcy2
                            End If

                        Else
                            ' Each later ledger entry gets its own row, repeating the voucher
                            ' fields except narration (column 12), which appears only on the
                            ' voucher's first row.
                            DGV_Display.Rows.Add()
                            TotRowCnt = TotRowCnt + 1
                            Ary_TotRowCnt.Add(TotRowCnt)
                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(0).Value = inbvodt
                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(6).Value = tdvotyp
                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(7).Value = tdvono
                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(11).Value = tdpn
                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(13).Value = tdnod
                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(14).Value = tdnot
                            Dim tdvl1nnm As String = ""
                            Dim tdllvlcy2 As String = ""

                            Try
                                tdvl1nnm = vl11Node.SelectSingleNode("LEDGERNAME").InnerText
                                tdllvlcy2 = vl11Node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = tdvl1nnm
                            If tdllvlcy2.Contains("-") Then
                                If tdllvlcy2.Contains("=") Then
                                    Dim square As String = tdllvlcy2
                                    Dim number As String() = square.Split(New Char() {"="c})
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = number(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = tdllvlcy2.Replace("-", "")
                                End If
                            ElseIf tdllvlcy2.Contains("=") Then
                                Dim square As String = tdllvlcy2
                                Dim number As String() = square.Split(New Char() {"="c})
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = number(1).Replace(" ₹ ", "")
                            Else
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = tdllvlcy2
                            End If
                        End If
                        ' Counting every entry, whichever branch ran, is what stops later entries
                        ' from writing over the header row.
                        xyCnt += 1
                    Next

                    Try
                        ' A failure that escapes the inner Try blocks ends this list for the
                        ' voucher. The inventory list below is still processed.
                        Dim vl2Node As XmlNodeList = vocRes.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each vl21Node As XmlNode In vl2Node
                            ' This branch runs only when LEDGERENTRIES.LIST produced nothing, so
                            ' this entry fills the row already added for the voucher.
                            If xyCnt = 0 Then
                                Dim tdvl2nnm As String = ""
                                Dim tdllvlcy2 As String = ""
                                Dim tdinvalsinm As String = ""
                                Dim tdinvaquty As String = ""
                                Dim tdinvaqgst As String = ""
                                Dim tdrat As String = ""
                                Dim tdinvaqty As String = ""

                                Try
                                    tdvl2nnm = vl21Node.SelectSingleNode("LEDGERNAME").InnerText
                                    tdllvlcy2 = vl21Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = tdvl2nnm
                                If tdllvlcy2.Contains("-") Then
                                    If tdllvlcy2.Contains("=") Then
                                        Dim square As String = tdllvlcy2
                                        Dim number As String() = square.Split(New Char() {"="c})
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = number(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = tdllvlcy2.Replace("-", "")
                                    End If
                                ElseIf tdllvlcy2.Contains("=") Then
                                    Dim square As String = tdllvlcy2
                                    Dim number As String() = square.Split(New Char() {"="c})
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = number(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = tdllvlcy2
                                End If

                                Try
                                    ' Only the first INVENTORYALLOCATIONS.LIST under this ledger
                                    ' entry is read. The three reads share one Try, so a missing
                                    ' STOCKITEMNAME leaves quantity and rate empty and
                                    ' StockItemName unchanged.
                                    tdinvalsinm = vl21Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    tdinvaquty = vl21Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    tdrat = vl21Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    ' StockItemName is a shared field holding the last stock item
                                    ' read. It is cleared at JP for every voucher.
                                    StockItemName = tdinvalsinm
                                Catch ex As Exception
                                End Try
                                Try
                                    ' Quantity keeps only the first number, with its decimal part,
                                    ' and the unit is whatever remains after the numbers are
                                    ' removed. For example, " 12.50 Box" gives "12.50" and "  Box",
                                    ' which the next check turns into "Box". Other units keep their
                                    ' surrounding spaces. A rate of "150.00/Box" gives "150.00".
                                    ' Empty inputs give empty strings.
                                    tdinvaqgst = Regex.Match(tdinvaquty, "\d+(?:\.\d+)?").Value.ToString
                                    tdinvaqty = Regex.Replace(tdinvaquty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    tdrat = Regex.Match(tdrat, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    ' Any unit text containing "Box", such as " Boxes", becomes
                                    ' exactly "Box". The Try covers a unit that is Nothing.
                                    If tdinvaqty.Contains("Box") Then
                                        tdinvaqty = "Box"
                                    End If
                                Catch ex As Exception
                                End Try
                                ' Column 10 repeats the ledger name for entries from this list and
                                ' the inventory list. Entries from LEDGERENTRIES.LIST leave it
                                ' empty.
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(10).Value = tdvl2nnm
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = tdinvalsinm
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(3).Value = tdinvaqgst
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(4).Value = tdinvaqty
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(5).Value = tdrat
                            Else
                                ' The same steps as the first-entry branch, applied to a fresh row
                                ' that repeats the voucher fields except narration.
                                DGV_Display.Rows.Add()
                                TotRowCnt = TotRowCnt + 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(0).Value = inbvodt
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(6).Value = tdvotyp
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(7).Value = tdvono
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(11).Value = tdpn
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(13).Value = tdnod
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(14).Value = tdnot
                                Dim tdvl2nnm As String = ""
                                Dim tdllvlcy2 As String = ""
                                Dim tdinvalsinm As String = ""
                                Dim tdinvaquty As String = ""
                                Dim tdinvaqgst As String = ""
                                Dim tdrat As String = ""
                                Dim tdinvaqty As String = ""

                                Try
                                    tdvl2nnm = vl21Node.SelectSingleNode("LEDGERNAME").InnerText
                                    tdllvlcy2 = vl21Node.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = tdvl2nnm
                                If tdllvlcy2.Contains("-") Then
                                    If tdllvlcy2.Contains("=") Then
                                        Dim square As String = tdllvlcy2
                                        Dim number As String() = square.Split(New Char() {"="c})
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = number(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = tdllvlcy2.Replace("-", "")
                                    End If
                                ElseIf tdllvlcy2.Contains("=") Then
                                    Dim square As String = tdllvlcy2
                                    Dim number As String() = square.Split(New Char() {"="c})
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = number(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = tdllvlcy2
                                End If

                                Try
                                    tdinvalsinm = vl21Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    tdinvaquty = vl21Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    tdrat = vl21Node.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    StockItemName = tdinvalsinm
                                Catch ex As Exception
                                End Try
                                Try
                                    ' Quantity, unit and rate are split exactly as in the branch
                                    ' above.
                                    tdinvaqgst = Regex.Match(tdinvaquty, "\d+(?:\.\d+)?").Value.ToString
                                    tdinvaqty = Regex.Replace(tdinvaquty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    tdrat = Regex.Match(tdrat, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    If tdinvaqty.Contains("Box") Then
                                        tdinvaqty = "Box"
                                    End If
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(10).Value = tdvl2nnm
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = tdinvalsinm
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(3).Value = tdinvaqgst
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(4).Value = tdinvaqty
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(5).Value = tdrat
                            End If
                            xyCnt += 1
                        Next
                    Catch ex As Exception

                    End Try
                    Try
                        ' invenNode holds the inventory entries in document order. invenNodeMc
                        ' flattens all their accounting allocations into one list, also in
                        ' document order.
                        Dim invenNode As XmlNodeList = vocRes.SelectNodes("ALLINVENTORYENTRIES.LIST")
                        Dim invenNodeMc As XmlNodeList = vocRes.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        ' gngdpn is the 1-based position of the current allocation in that
                        ' flattened list.
                        Dim gngdpn As Integer = 0
                        Dim tdstkitn As String = ""
                        Dim tdstkqty As String = ""
                        Dim tdstkqtry_box As String = ""
                        Dim tdstkrath As String = ""
                        Dim tdstkunit As String = ""
                        ' Rows come from allocations, not from inventory entries, so an inventory
                        ' entry with no ACCOUNTINGALLOCATIONS.LIST adds no row.
                        For Each invenNodeM As XmlNode In invenNodeMc
                            gngdpn = gngdpn + 1
                            ' Exit For ends the loop after its first pass, so only the inventory
                            ' entry at index gngdpn - 1 is read. The n-th allocation is paired by
                            ' position with the n-th inventory entry. With two entries of one
                            ' allocation each, allocation 1 takes entry 0 and allocation 2 takes
                            ' entry 1. With one entry of two allocations, the second pass runs
                            ' from 1 to 0, the body is skipped, and the row repeats entry 0's
                            ' stock values.
                            For obdgdpn As Integer = (gngdpn - 1) To invenNode.Count - 1
                                ' Resetting here keeps a missing child from inheriting the
                                ' previous entry's value, but only when the loop body runs.
                                tdstkitn = ""
                                tdstkqty = ""
                                tdstkrath = ""
                                tdstkunit = ""
                                Try
                                    tdstkitn = invenNode.Item(obdgdpn).SelectSingleNode("STOCKITEMNAME").InnerText
                                    tdstkqty = invenNode.Item(obdgdpn).SelectSingleNode("ACTUALQTY").InnerText
                                    tdstkrath = invenNode.Item(obdgdpn).SelectSingleNode("RATE").InnerText
                                    StockItemName = tdstkitn
                                Catch ex As Exception
                                End Try
                                Try
                                    tdstkqtry_box = Regex.Match(tdstkqty, "\d+(?:\.\d+)?").Value.ToString
                                    tdstkunit = Regex.Replace(tdstkqty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    tdstkrath = Regex.Match(tdstkrath, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    If tdstkunit.Contains("Box") Then
                                        tdstkunit = "Box"
                                    End If
                                Catch ex As Exception
                                End Try
                                Exit For
                            Next
                            ' This branch runs only when neither ledger list gave an entry, so the
                            ' first allocation fills the voucher's header row with both ledger and
                            ' stock values.
                            If xyCnt = 0 Then
                                Dim gnvl1nnm As String = ""
                                Dim tdvl2nnm As String = ""

                                Try
                                    gnvl1nnm = invenNodeM.SelectSingleNode("LEDGERNAME").InnerText
                                    tdvl2nnm = invenNodeM.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                'These are not qty table but ledger amount which directly affacts profit n loss
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = gnvl1nnm
                                ' The allocation's ledger name goes into both column 1 and column
                                ' 10. Columns 2 to 5 take the paired inventory entry's values.
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(10).Value = gnvl1nnm
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = tdstkitn
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(3).Value = tdstkqtry_box
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(4).Value = tdstkunit
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(5).Value = tdstkrath
                                If tdvl2nnm.Contains("-") Then
                                    If tdvl2nnm.Contains("=") Then
                                        Dim square As String = tdvl2nnm
                                        Dim number As String() = square.Split(New Char() {"="c})
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = number(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = tdvl2nnm.Replace("-", "")
                                    End If
                                ElseIf tdvl2nnm.Contains("=") Then
                                    Dim square As String = tdvl2nnm
                                    Dim number As String() = square.Split(New Char() {"="c})
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = number(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = tdvl2nnm
                                End If
                            Else
                                ' Each further allocation adds a row that repeats the voucher
                                ' fields except narration, plus the paired stock values.
                                DGV_Display.Rows.Add()
                                TotRowCnt = TotRowCnt + 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(0).Value = inbvodt
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(6).Value = tdvotyp
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(7).Value = tdvono
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(11).Value = tdpn
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(13).Value = tdnod
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(14).Value = tdnot
                                Dim gnvl1nnm As String = ""
                                Dim tdvl2nnm As String = ""

                                Try
                                    gnvl1nnm = invenNodeM.SelectSingleNode("LEDGERNAME").InnerText
                                    tdvl2nnm = invenNodeM.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = gnvl1nnm
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(10).Value = gnvl1nnm
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = tdstkitn
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(3).Value = tdstkqtry_box
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(4).Value = tdstkunit
                                DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(5).Value = tdstkrath
                                If tdvl2nnm.Contains("-") Then
                                    If tdvl2nnm.Contains("=") Then
                                        Dim square As String = tdvl2nnm
                                        Dim number As String() = square.Split(New Char() {"="c})
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = number(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = tdvl2nnm.Replace("-", "")
                                    End If
                                ElseIf tdvl2nnm.Contains("=") Then
                                    Dim square As String = tdvl2nnm
                                    Dim number As String() = square.Split(New Char() {"="c})
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = number(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = tdvl2nnm
                                End If
                            End If
                            ' This shares the counter with the two ledger lists above.
                            xyCnt += 1
                        Next
                    Catch ex As Exception

                    End Try
' This runs for every voucher, including the skipped Payroll and Attendance ones. It clears
' StockItemName and the per-voucher row counters.
JP:                     StockItemName = ""
                    TotRowCnt = 0
                    Ary_TotRowCnt.Clear()
                Next

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Columns 15 and 16 are both filled whenever either option is ticked. The unwanted one
            ' is removed later by the header-based deletion loop.
            If Chk_Trans_Parent.Checked = True Or Chk_Trans_PriGrp.Checked = True Then
                Try
                    Dim SqlConnection As New OdbcConnection
                    Dim SqlDatasetLed As New DataTable
                    Dim ledgerAdapter As OdbcDataAdapter
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data
                        ' sources are registered per bitness, so the DSN is chosen to match the
                        ' running process.
                        If IntPtr.Size = 4 Then
                            SqlConnection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            SqlConnection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim gnl3lin As String = ""
                    ' The query returns each ledger's name, parent and primary group, read below
                    ' by position as row(0), row(1) and row(2).
                    gnl3lin = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' Open sits outside the inner Try. A missing DSN or an unreachable server goes
                    ' to the outer Catch, which is silent, so columns 15 and 16 stay empty.
                    ' Finally closes the connection even if Fill throws.
                    SqlConnection.Open()
                    Try
                        ledgerAdapter = New OdbcDataAdapter(gnl3lin, SqlConnection)
                        ledgerAdapter.Fill(SqlDatasetLed)
                    Finally
                        SqlConnection.Close()
                    End Try
                    ' Every ledger is compared with every grid row, case-insensitively, on column
                    ' 1. With 500 ledgers and 2,000 rows that is a million comparisons. If two
                    ' ledgers differ only in case, the later one's parent and group win.
                    For Each row As DataRow In SqlDatasetLed.Rows
                        For obgdi As Integer = 0 To DGV_Display.RowCount - 1
                            If LCase(row(0)) = LCase(DGV_Display.Rows.Item(obgdi).Cells(1).Value) Then
                                DGV_Display.Rows.Item(obgdi).Cells(15).Value = row(1)
                                DGV_Display.Rows.Item(obgdi).Cells(16).Value = row(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If


            ' This pass keeps only digits and dots in both amount columns, so " 1,640.00" becomes
            ' "1640.00". For Each walks the original string, so reassigning inputString does not
            ' disturb it. Each Replace removes every copy of a character, so a repeated character
            ' does no harm.
            Try
                For iu As Integer = 0 To DGV_Display.Rows.Count - 1
                    If (DGV_Display.Rows(iu).Cells(8).Value) IsNot Nothing Then
                        DGV_Display.Rows(iu).Cells(8).Value = DGV_Display.Rows(iu).Cells(8).Value.ToString.Replace("-", "")
                        Dim inputString As String = DGV_Display.Rows(iu).Cells(8).Value
                        ' In VB, <> Nothing is also False for "", so an empty amount is written
                        ' back unchanged.
                        If inputString <> Nothing Then
                            For Each c As Char In inputString
                                Select Case c
                                    Case "0" To "9", "."
                                    Case Else
                                        ' remove character and see if it fixes problem
                                        inputString = inputString.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(iu).Cells(8).Value = inputString
                    End If
                    ' Column 9 skips the explicit minus removal, but the filter drops minus signs
                    ' anyway.
                    If (DGV_Display.Rows(iu).Cells(9).Value) IsNot Nothing Then
                        Dim inputString As String = DGV_Display.Rows(iu).Cells(9).Value
                        If inputString <> Nothing Then
                            For Each c As Char In inputString
                                Select Case c
                                    Case "0" To "9", "."
                                    Case Else
                                        ' remove character and see if it fixes problem
                                        inputString = inputString.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(iu).Cells(9).Value = inputString
                    End If
                Next
            Catch ex As Exception

            End Try

            ' Only the grid's alignment changes here. The worksheet alignment is set separately
            ' after pasting.
            DGV_Display.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Rb_Details.Checked = True Then
                GFName = "SalesRegisterInventory_Details"
            End If
            ' This assignment runs whatever the details option chose just above, so GFName is
            ' always Inventory_Transaction from here on. It keys both the activity log and the
            ' first sheet-name lookup.
            GFName = "Inventory_Transaction"
            Try

                Try
                    ' A failure to read the company name is ignored, and the log entry is still
                    ' written.
                    GetCompanyName()
                Catch ex As Exception

                End Try

                ' The log fields are all assigned before TCAAT_AddTo_Table(1) is called. If no
                ' workbook is active, the workbook and sheet reads throw and those fields keep
                ' their previous values.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                Try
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
            ' Both branches add and name a sheet. Only the non-empty branch writes data to it; an
            ' empty grid gets the No Records Found text further down.
            If DGV_Display.RowCount = 0 Then
                Dim objChcktab As Object
                ' Worksheets.Add with Before omitted and After set to the active sheet puts the
                ' new sheet right after it and makes it active. Every later ActiveSheet call
                ' relies on that.
                objChcktab = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim strPar As String = GFName
                Try

                    Dim sindName As String = ListOfSheetNames(strPar)
                    ' If the rename fails, for example because Excel rejects a duplicate sheet
                    ' name, the sheet keeps Excel's default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & sindName
                Catch ex As Exception

                End Try
            Else
                Dim objChcktab As Object
                objChcktab = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim strPar As String = GFName
                Try

                    Dim sindName As String = ListOfSheetNames(strPar)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & sindName

                Catch ex As Exception

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                For iz As Integer = 0 To DGV_Display.Columns.Count - 1
                    ' Excel cells are 1-based, so grid column iz goes to sheet column iz + 1 in
                    ' the header row.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (iz + 1)) = DGV_Display.Columns(iz).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The grid is copied without headers, because row 1 already holds them. The
                    ' clipboard then carries only data rows as tab-separated Unicode text.
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                    Dim scientificList As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    ' This replaces whatever the clipboard held. It is cleared once the paste is
                    ' done.
                    Clipboard.SetText(scientificList, TextDataFormat.UnicodeText)
                    ' The target starts at A2 and ends at the column letter ConvertToLetter gives
                    ' for the column count, on row RowCount + 1. With 40 grid rows, data fills
                    ' sheet rows 2 to 41.
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected before FreezePanes so that the header row above it stays in
                ' view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Any used column wider than 80 is capped at 80 with wrapped text. mn starts at 0,
                ' so the sheet column is 1 + mn.
                For mn As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1 + mn).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1 + mn).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1 + mn).select()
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
                    ' Column A (dates) and columns D, E and F (quantity, unit, rate) are
                    ' right-aligned. Application.Cells refers to the active sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception
                End Try
            End If
            FreezeHeaderRow()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Only the first 20 header cells are searched. The order columns are found by
                ' their header text, not by a fixed position.
                For iz As Integer = 20 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iz).Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iz).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iz).Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iz).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                Next
            Catch ex As Exception
            End Try
            'Delete
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False

                ' The scan runs from right to left, so deleting a column only shifts columns
                ' already checked. Headers must match the grid's header text exactly, and one
                ' OrderNo checkbox controls both order columns.
                For iz As Integer = 20 To 1 Step -1
                    If Chk_Trans_PriGrp.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iz).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iz).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Trans_Parent.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iz).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iz).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_OrderNo.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iz).Value = "OrderDate" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iz).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iz).Value = "OrderNo" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iz).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Narration.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iz).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iz).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_PartyLedgerName.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iz).Value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(iz).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select()
            Try
                ' This removes the file written by the XML fallback. When the in-memory parse
                ' succeeded, the file normally does not exist and nothing happens.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 toggles filtering for the header row. On the freshly added
                ' sheet, it turns the filter buttons on.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' With no rows, the sheet shows only this text in A1.
                If DGV_Display.RowCount = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Try
                EmpRow()
                TL_DeleteColumn()
                ' TCAAT_TrendlineStatus is set as the string "True". ShowDialog is modal, so the
                ' routine waits until the trendline form closes.
                TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines.Checked = True Then
                    Try
                        Dim trend As New Frm_Trendline
                        trend.ShowDialog()
                    Catch ex As Exception
                    End Try
                Else

                End If
            Catch ex As Exception
            End Try
            ' Del_EmpCol runs only when trendlines were not requested.
            If Chk_Trendlines.Checked = True Then
            Else
                Del_EmpCol()
            End If
            Try
                ' The sheet is renamed using the Inventory_Vouchers key, replacing the name given
                ' when the sheet was added. If this fails, the earlier name stays.
                Dim sindName As String = ListOfSheetNames("Inventory_Vouchers")
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & sindName
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' The outer handler restores alerts and screen updating before showing the error.
            ' EndProgressBar also runs again after the Try.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
        ' This final call covers normal completion and the outer handler, but not the paths that
        ' left through Exit Sub.
        EndProgressBar()
    End Sub

End Class
