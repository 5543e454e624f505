' Pulls one ledger's vouchers out of Tally and turns them into a formatted, filtered Excel sheet.
' Inventory_Transaction builds an XML export envelope from the two date pickers and
' SelectedLedgerName, sends it through Response_TallyRequest, cleans and parses the reply, and
' writes at least one DataGridView row per voucher plus one per extra ledger, all-ledger or
' accounting-allocation entry. It then pastes the grid onto a new sheet, filters that sheet to the
' ledger, copies the visible rows to another new sheet, deletes the full sheet and calls
' Classify_LedgerName. Extract_InventoryLedgers runs that method once for each name in
' ListOfLedgers. State passes through form fields rather than return values: SelectedLedgerName,
' StockItemName, TotRowCnt, Ary_TotRowCnt and Inv_DeletedShtName, along with the grid itself,
' which each run clears first.
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Xml
Imports Mixpanel
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fetches the selected ledger's vouchers for the chosen dates and writes one grid row per
    ''' ledger or inventory entry. The grid is then copied to a new sheet, filtered to the ledger,
    ''' and reduced to the matching rows. Screen updating is turned back on here only on the two
    ''' error exits.
    ''' </summary>
    Private Sub Inventory_Transaction()
        ' Both are switched off before any work, so the sheet building below runs without redraws
        ' or Excel prompts. The normal path does not turn screen updating back on in this method,
        ' and Extract_InventoryLedgers does so after its last ledger.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' The progress bar opened here is closed on the early exits and again on the normal
            ' path, just before the temporary XML file is deleted. Extract_InventoryLedgers closes
            ' it once more after the last ledger.
            GlobalVariable1.STartProgressBar()
            ' sr1 holds the raw Tally response and is overwritten by each cleaning step below, so
            ' every later step works on the previous step's output rather than on the original
            ' text.
            Dim sr1 As String = Nothing
            ' Cleared before the envelope is rebuilt, so a failure while building the request
            ' leaves no envelope from a previous ledger's run in RequestXML.
            GlobalVariable1.RequestXML = Nothing
            Try
                ' If clearing throws, the error is ignored and new rows are appended after
                ' whatever remains in the grid.
                DGV_ExtInventory.Rows.Clear()
            Catch ex As Exception
            End Try
            ' The request below reads Ledger, while the AutoFilter near the end reads
            ' SelectedLedgerName directly. Both hold the same name for the whole run.
            Ledger = SelectedLedgerName
            Try
                ' Dates go out as day/month/year with no zero padding, so 5 April 2023 is sent as
                ' 5/4/2023. The ledger name is XML-escaped and wrapped in double quotes inside
                ' CHILDOF, so names containing &, < or quotes still form a valid request.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate1.Value.Day & "/" & Dtp_StartDate1.Value.Month & "/" & Dtp_StartDate1.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate1.Value.Day & "/" & Dtp_EndDate1.Value.Month & "/" & Dtp_EndDate1.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & System.Security.SecurityElement.Escape(Ledger) & """</CHILDOF><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                sr1 = Nothing
                ' Any exception thrown while building the envelope or inside Response_TallyRequest
                ' lands in the catch below, before any sheet is created.
                sr1 = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the whole response, text values
                    ' included. If the response is Nothing, Replace throws, the error is swallowed
                    ' and sr1 stays Nothing, which the empty check below turns into a silent exit.
                    sr1 = sr1.Replace("?", "")
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only failures while building or fetching the request land here. The method
                ' returns, and Extract_InventoryLedgers then moves on to its next ledger.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB, comparing a String to Nothing is also true for "", so an empty response exits
            ' here just like a missing one. Only the progress bar is closed on this path.
            If sr1 = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim value = sr1
                ' Encoded CR/LF pairs and &quot; are dropped before parsing. Multi-line narrations
                ' therefore arrive as one line, and quote marks in any text vanish.
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                ' The alternatives are tried in order at each position, so the combined &#13;&#10;
                ' pair is matched before the single codes. For example, Line1&#13;&#10;Line2
                ' becomes Line1Line2 with no space between the two parts.
                Dim result As String = pattern.Replace(value, "")
                sr1 = result
            Catch ex As Exception

            End Try
            Try
                ' ChrW(5) is a control character that XML 1.0 does not allow, so it must become a
                ' space before parsing or Load throws.
                sr1 = sr1.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xdc As New XmlDocument
                Try
                    ' The cleaned text is parsed straight from memory. The file-based fallback
                    ' runs only when this parse throws.
                    xdc.Load(New StringReader(sr1))
                Catch ex As Exception
                    ' Fallback parse: GetNewXMLFile must leave a loadable file at this path. The
                    ' same file is deleted near the end of the method.
                    GetNewXMLFile(sr1)
                    ' If this second Load also throws, the error reaches the outer handler further
                    ' down, which shows the message and abandons the run for this ledger.
                    xdc.Load(String.Concat(pfFolderPath, "\PRISAREX\T_CAAT\test_Db.XML"))
                End Try

                Dim objNodelist As XmlNodeList
                Dim objNd As XmlNode
                ' These holders are declared once outside the voucher loop and reset at the top of
                ' each pass. extractedDate and PO_Date receive the display forms of Date1 and
                ' PurOrderDate.
                Dim Date1 As String = Nothing
                Dim Vtype1 As String = Nothing
                Dim VNo1 As String = Nothing
                Dim PartyName1 As String = Nothing
                Dim extractedDate As String = Nothing
                Dim Narration1 As String = Nothing
                Dim PurOrderNo As String = Nothing
                Dim PurOrderDate As String = Nothing
                Dim PO_Date As String = Nothing
                ' Only VOUCHER nodes at this exact path are read. An empty list leaves the grid
                ' empty and leads to the "No Records Found" sheet.
                objNodelist = xdc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' Every per-voucher field is reset so a missing node cannot carry over the
                ' previous voucher's value.
                For Each objNd In objNodelist
                    Date1 = Nothing
                    Vtype1 = Nothing
                    VNo1 = Nothing
                    PartyName1 = Nothing
                    extractedDate = Nothing
                    Narration1 = Nothing
                    PurOrderNo = Nothing
                    PurOrderDate = Nothing
                    PO_Date = Nothing
                    Try
                        ' A missing node makes SelectSingleNode return Nothing, and .InnerText
                        ' then throws. The catch leaves the field Nothing, and the same pattern
                        ' applies to every lookup below.
                        Vtype1 = objNd.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    ' If the type node was missing, Vtype1 is Nothing, matches neither name, and
                    ' the voucher is processed normally.
                    Try
                        ' Payroll and Attendance vouchers are skipped entirely and add no grid
                        ' rows.
                        If Vtype1 = "Payroll" Or Vtype1 = "Attendance" Then
                            GoTo Line7
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' The conversion further down slices DATE as yyyymmdd: characters 0 to 3
                        ' are the year, 4 and 5 the month, and 6 and 7 the day.
                        Date1 = objNd.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VNo1 = objNd.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' PARTYNAME, NARRATION and the two order fields end up in grid cells 11 to
                        ' 14. A missing node leaves the matching cell empty on every row of the
                        ' voucher.
                        PartyName1 = objNd.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Narration1 = objNd.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' Only the first INVOICEORDERLIST.LIST of the voucher is consulted, so a
                        ' voucher linked to several orders shows only the first order's number and
                        ' date.
                        PurOrderNo = objNd.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        PurOrderDate = objNd.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' The test treats Nothing and "" alike. And evaluates both sides, which
                        ' does no harm here because comparing Nothing with "" does not throw in
                        ' VB.
                        If PurOrderDate IsNot Nothing And PurOrderDate <> "" Then
                            ' CDate only tests whether the sliced parts form a date, and its
                            ' result is overwritten on the next line. Either way PO_Date ends up
                            ' as day, month name and year separated by spaces. For example,
                            ' 20230405 gives 05, then getMonthName("04"), then 2023.
                            PO_Date = CDate(PurOrderDate.Substring(6, 2) & "/" & PurOrderDate.Substring(4, 2) & "/" & PurOrderDate.Substring(0, 4))
                            PO_Date = PurOrderDate.Substring(6, 2) & " " & getMonthName(PurOrderDate.Substring(4, 2)) & " " & PurOrderDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' The catch builds the same string as the try, so a value that CDate
                        ' rejects still gets the readable form. The value still needs at least
                        ' eight characters; otherwise Substring throws here too and the error
                        ' escapes to the outer handler.
                        PO_Date = PurOrderDate.Substring(6, 2) & " " & getMonthName(PurOrderDate.Substring(4, 2)) & " " & PurOrderDate.Substring(0, 4)
                    End Try
                    Try
                        If Date1 IsNot Nothing And Date1 <> "" Then
                            ' This is the same conversion for the voucher date. For example,
                            ' 20240131 yields 31, getMonthName("01") and 2024 joined by spaces,
                            ' and that text goes into grid cell 0 of every row of this voucher.
                            extractedDate = CDate(Date1.Substring(6, 2) & "/" & Date1.Substring(4, 2) & "/" & Date1.Substring(0, 4))
                            extractedDate = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        extractedDate = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                    End Try
                    ' First row of the voucher: columns 0, 6, 7 and 11 to 14 hold the voucher
                    ' header, and the entry loops fill the rest.
                    Dim ledgerentries1 As XmlNodeList = objNd.SelectNodes("LEDGERENTRIES.LIST")
                    ' The row is created before any entry is read, so a voucher with no entry
                    ' lists still appears as one row carrying only its header cells.
                    DGV_ExtInventory.Rows.Add()
                    ' TotRowCnt and Ary_TotRowCnt track rows of the current voucher only and are
                    ' reset at Line7.
                    TotRowCnt += 1
                    Ary_TotRowCnt.Add(TotRowCnt)
                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(0).Value = extractedDate
                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(6).Value = Vtype1
                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(7).Value = VNo1
                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(11).Value = PartyName1
                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(12).Value = Narration1
                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(13).Value = PurOrderNo
                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(14).Value = PO_Date
                    ' dc counts entries across all three entry lists of this voucher and is not
                    ' reset between them. Only the very first entry of any kind fills the row
                    ' added above, and every later entry, even one in another list, adds its own
                    ' row.
                    Dim dc As Integer = 0
                    For Each objNd1 As XmlNode In ledgerentries1
                        If dc = 0 Then
                            Dim LedgName As String = ""
                            Dim LedgAmount As String = ""
                            Try
                                ' Both reads share one Try. If LEDGERNAME is missing, AMOUNT is
                                ' not read either and both stay empty. An empty amount contains no
                                ' "-" and is written unchanged to cell 9.
                                LedgName = objNd1.SelectSingleNode("LEDGERNAME").InnerText
                                LedgAmount = objNd1.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(1).Value = LedgName
                            ' The sign decides the column. An amount containing "-" anywhere goes
                            ' to cell 8 with the sign removed, and any other amount goes to cell
                            ' 9. For example, -2500.00 gives 2500.00 in cell 8, and 2500.00 gives
                            ' 2500.00 in cell 9.
                            If LedgAmount.Contains("-") Then
                                If LedgAmount.Contains("=") Then
                                    ' Only the text after the first "=" is kept. For example, "-10
                                    ' = -₹ 800.00" splits into "-10 " and " -₹ 800.00", and the
                                    ' replace leaves " 800.00". The leading space is removed later
                                    ' by the amount cleanup.
                                    Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                Else
                                    ' Replace removes every "-" in the text, not only a leading
                                    ' one.
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = LedgAmount.Replace("-", "")
                                End If
                            Else
                                If LedgAmount.Contains("=") Then
                                    Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                    ' Here the replace targets the rupee sign with a space on both
                                    ' sides. For example, "10 = ₹ 800.00" gives words(1) as " ₹
                                    ' 800.00", which becomes "800.00".
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                Else
                                    ' Without "=" the amount is copied as received, e.g.
                                    ' "1,250.00" stays "1,250.00" until the cleanup pass after the
                                    ' loop removes the comma.
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = LedgAmount
                                End If
                            End If
                        Else
                            ' Continuation rows repeat the voucher header cells but not the
                            ' narration (cell 12), so the narration appears only on a voucher's
                            ' first row.
                            DGV_ExtInventory.Rows.Add()
                            ' Each continuation row also advances the per-voucher counter. After a
                            ' voucher with three entries, TotRowCnt is 3 and Ary_TotRowCnt holds
                            ' 1, 2 and 3.
                            TotRowCnt += 1
                            Ary_TotRowCnt.Add(TotRowCnt)
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(0).Value = extractedDate
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(6).Value = Vtype1
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(7).Value = VNo1
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(11).Value = PartyName1
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(13).Value = PurOrderNo
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(14).Value = PO_Date
                            Dim LedgName As String = ""
                            Dim LedgAmount As String = ""
                            ' This uses the same shared-Try parsing as the first-entry branch, but
                            ' writes to the row just added rather than the voucher's first row.
                            Try
                                LedgName = objNd1.SelectSingleNode("LEDGERNAME").InnerText
                                LedgAmount = objNd1.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(1).Value = LedgName
                            If LedgAmount.Contains("-") Then
                                If LedgAmount.Contains("=") Then
                                    Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                Else
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = LedgAmount.Replace("-", "")
                                End If
                            Else
                                If LedgAmount.Contains("=") Then
                                    Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                Else
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = LedgAmount
                                End If
                            End If
                        End If
                        dc = dc + 1
                    Next
                    Try
                        ' Each entry here also carries its stock item, quantity, unit and rate in
                        ' columns 2 to 5, with the ledger name repeated in column 10.
                        Dim ledgerentries2 As XmlNodeList = objNd.SelectNodes("ALLLEDGERENTRIES.LIST")
                        ' These entries continue the same dc count. If LEDGERENTRIES.LIST had any
                        ' entry, every entry here adds a new row instead of filling the first one.
                        For Each objNd1 As XmlNode In ledgerentries2
                            If dc = 0 Then
                                Dim LedgName As String = ""
                                Dim LedgAmount As String = ""
                                Dim InvName As String = ""
                                Dim ActualQty As String = ""
                                Dim ActUQC As String = ""
                                Dim Rate As String = ""
                                Dim UQC As String = ""
                                Try
                                    ' As in the first loop, a missing LEDGERNAME also skips the
                                    ' AMOUNT read, leaving an empty amount in cell 9.
                                    LedgName = objNd1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgAmount = objNd1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(1).Value = LedgName
                                If LedgAmount.Contains("-") Then
                                    If LedgAmount.Contains("=") Then
                                        Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = LedgAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgAmount.Contains("=") Then
                                        Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = LedgAmount
                                    End If
                                End If
                                Try
                                    ' Only the first INVENTORYALLOCATIONS.LIST of the entry is
                                    ' read. If the item name, quantity or rate is missing, this
                                    ' row's amount cells 8 and 9 are blanked.
                                    InvName = objNd1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    ActualQty = objNd1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    Rate = objNd1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    ' StockItemName is set only after all three reads succeed. It
                                    ' therefore records the last stock item fully read in this
                                    ' voucher, which the check after the loops relies on.
                                    StockItemName = InvName
                                Catch ex As Exception
                                    ' The blanking runs after the amount was already written
                                    ' above. An entry without a complete inventory allocation
                                    ' therefore keeps its ledger name in cells 1 and 10 but shows
                                    ' no amount.
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = ""
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = ""
                                    LedgAmount = ""
                                End Try
                                Try
                                    ' Quantity keeps only its first number, with its decimal part,
                                    ' and the unit keeps the text with all numbers removed. E.g.
                                    ' "12.50 Nos" gives "12.50" and " Nos", and "1,200 Nos" gives
                                    ' just "1". The rate keeps only its first number, e.g.
                                    ' "150.00/Nos" gives "150.00".
                                    ActUQC = Regex.Match(ActualQty, "\d+(?:\.\d+)?").Value.ToString
                                    ' Because the comma is not part of the number pattern, "1,200
                                    ' Nos" gives the unit ", Nos".
                                    UQC = Regex.Replace(ActualQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception

                                End Try
                                Try
                                    ' Any unit text containing "Box" collapses to exactly "Box".
                                    If UQC.Contains("Box") Then UQC = "Box"
                                Catch ex As Exception

                                End Try
                                ' Cell 10 repeats the ledger name only for rows built from this
                                ' list and from the allocation loop below. Rows from
                                ' LEDGERENTRIES.LIST leave it empty.
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(10).Value = LedgName
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(2).Value = InvName
                                ' Cells 3, 4 and 5 receive the quantity's number, the unit text
                                ' and the rate's number. When no STOCKITEMNAME was found, all four
                                ' item cells stay empty, because Regex on "" yields "".
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(3).Value = ActUQC
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(4).Value = UQC
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(5).Value = Rate
                            Else
                                ' This builds the continuation row for an ALLLEDGERENTRIES.LIST
                                ' entry. The header cells are repeated without the narration, and
                                ' then the same ledger, amount and inventory parsing fills the
                                ' rest.
                                DGV_ExtInventory.Rows.Add()
                                TotRowCnt += 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(0).Value = extractedDate
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(6).Value = Vtype1
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(7).Value = VNo1
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(11).Value = PartyName1
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(13).Value = PurOrderNo
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(14).Value = PO_Date
                                Dim LedgName As String = ""
                                Dim LedgAmount As String = ""
                                Dim InvName As String = ""
                                Dim ActualQty As String = ""
                                Dim ActUQC As String = ""
                                Dim Rate As String = ""
                                Dim UQC As String = ""
                                Try
                                    LedgName = objNd1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgAmount = objNd1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(1).Value = LedgName
                                If LedgAmount.Contains("-") Then
                                    If LedgAmount.Contains("=") Then
                                        Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = LedgAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgAmount.Contains("=") Then
                                        Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = LedgAmount
                                    End If
                                End If
                                Try
                                    InvName = objNd1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    ActualQty = objNd1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    Rate = objNd1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    ' As in the first-row branch, StockItemName changes only when
                                    ' the name, quantity and rate were all found.
                                    StockItemName = InvName
                                Catch ex As Exception
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = ""
                                    DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = ""
                                    LedgAmount = ""
                                End Try
                                Try
                                    ActUQC = Regex.Match(ActualQty, "\d+(?:\.\d+)?").Value.ToString
                                    UQC = Regex.Replace(ActualQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception

                                End Try
                                Try
                                    If UQC.Contains("Box") Then UQC = "Box"
                                Catch ex As Exception

                                End Try
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(10).Value = LedgName
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(2).Value = InvName
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(3).Value = ActUQC
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(4).Value = UQC
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(5).Value = Rate
                            End If
                            dc = dc + 1
                        Next
                    Catch ex As Exception

                    End Try
                    Try
                        ' ALLINVENTORYENTRIES.LIST nodes supply the stock item, quantity and rate.
                        ' Their nested ACCOUNTINGALLOCATIONS.LIST nodes supply the ledger and
                        ' amount, and each allocation becomes one grid row.
                        Dim ledgerentries3 As XmlNodeList = objNd.SelectNodes("ALLINVENTORYENTRIES.LIST")
                        ' This path gathers the allocations of every inventory entry of the
                        ' voucher into one list in document order. A stock entry with two
                        ' allocations yields two rows that repeat the same item details.
                        Dim ledgerentries4 As XmlNodeList = objNd.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        ' These item values are declared outside the loop and persist between
                        ' allocations.
                        Dim sr_INV As Integer = 0
                        Dim InvName1 As String = ""
                        Dim ActQty1 As String = ""
                        Dim ActUQC2 As String = ""
                        Dim AmtVal1 As String = ""
                        Dim UQC2 As String = ""
                        ' Each accounting allocation is paired with the inventory entry that
                        ' holds it. The inner loop passes over the other entries, reads that one
                        ' and exits.
                        For Each objNd1 As XmlNode In ledgerentries4
                            sr_INV = sr_INV + 1
                            For i As Integer = 0 To ledgerentries3.Count - 1
                                ' IsNot compares node references, so entries are matched by
                                ' identity rather than content. Two inventory entries with
                                ' identical text are still told apart.
                                If ledgerentries3(i) IsNot objNd1.ParentNode Then Continue For
                                InvName1 = ""
                                ActQty1 = ""
                                AmtVal1 = ""
                                UQC2 = ""
                                Try
                                    ' All three reads share one Try. If STOCKITEMNAME is missing,
                                    ' the quantity and rate stay "" and StockItemName keeps its
                                    ' earlier value.
                                    InvName1 = ledgerentries3(i).SelectSingleNode("STOCKITEMNAME").InnerText
                                    ActQty1 = ledgerentries3(i).SelectSingleNode("ACTUALQTY").InnerText
                                    AmtVal1 = ledgerentries3(i).SelectSingleNode("RATE").InnerText
                                    StockItemName = InvName1
                                Catch ex As Exception

                                End Try
                                Try
                                    ActUQC2 = Regex.Match(ActQty1, "\d+(?:\.\d+)?").Value.ToString
                                    UQC2 = Regex.Replace(ActQty1, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    AmtVal1 = Regex.Match(AmtVal1, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception

                                End Try
                                Try
                                    If UQC2.Contains("Box") Then UQC2 = "Box"
                                Catch ex As Exception

                                End Try
                                Exit For
                            Next
                            ' The ledger name and amount come from the allocation, while the item
                            ' details come from the paired inventory entry.
                            If dc = 0 Then
                                Dim LedgName As String = ""
                                Dim LedgAmount As String = ""

                                Try
                                    ' The ledger name and amount are read from the allocation node
                                    ' itself, not from the inventory entry that holds it.
                                    LedgName = objNd1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgAmount = objNd1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                ' Unlike the ledger-entry branches, cell 10 and the item cells are
                                ' written before the amount here. A missing item does not blank
                                ' cells 8 and 9 in this branch.
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(1).Value = LedgName
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(10).Value = LedgName
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(2).Value = InvName1
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(3).Value = ActUQC2
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(4).Value = UQC2
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(5).Value = AmtVal1

                                If LedgAmount.Contains("-") Then
                                    If LedgAmount.Contains("=") Then
                                        Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = LedgAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgAmount.Contains("=") Then
                                        Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = LedgAmount
                                    End If
                                End If
                            Else
                                ' This is the continuation row for the second and later
                                ' allocations. It repeats the voucher header cells without the
                                ' narration, as the other loops do.
                                DGV_ExtInventory.Rows.Add()
                                TotRowCnt += 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(0).Value = extractedDate
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(6).Value = Vtype1
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(7).Value = VNo1
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(11).Value = PartyName1
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(13).Value = PurOrderNo
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(14).Value = PO_Date

                                Dim LedgName As String = ""
                                Dim LedgAmount As String = ""

                                Try
                                    LedgName = objNd1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedgAmount = objNd1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(1).Value = LedgName
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(10).Value = LedgName
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(2).Value = InvName1
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(3).Value = ActUQC2
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(4).Value = UQC2
                                DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(5).Value = AmtVal1
                                If LedgAmount.Contains("-") Then
                                    If LedgAmount.Contains("=") Then
                                        Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = LedgAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedgAmount.Contains("=") Then
                                        Dim words As String() = LedgAmount.Split(New Char() {"="c})
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = LedgAmount
                                    End If
                                End If
                            End If
                            ' dc grows by one per allocation, so once any row exists for this
                            ' voucher, every further allocation, across all inventory entries,
                            ' adds a row.
                            dc = dc + 1
                        Next
                    Catch ex As Exception

                    End Try

                    Try
                        ' StockItemName = Nothing is also true for "". When no stock item was read
                        ' for this voucher, only the last row written gets its amounts cleared.
                        If StockItemName = Nothing Then
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(8).Value = ""
                            DGV_ExtInventory.Rows(DGV_ExtInventory.RowCount - 1).Cells(9).Value = ""
                        End If
                    Catch ex As Exception

                    End Try


' Every voucher reaches this point, skipped ones included, so the per-voucher stock name and row
' count always start fresh.
Line7:
                    StockItemName = ""
                    TotRowCnt = 0
                    Ary_TotRowCnt.Clear()
                Next

            Catch ex As Exception
                ' Any error that escapes the per-field handlers abandons the whole extraction. No
                ' sheet is created, and the filtering and classifying steps after it never run.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Amount cells keep only digits and ".", e.g. "₹ 1,200.50" becomes "1200.50".
                ' Nothing is skipped, and "" counts as Nothing, so it is written back unchanged.
                For i As Integer = 0 To DGV_ExtInventory.Rows.Count - 1
                    If DGV_ExtInventory.Rows(i).Cells(8).Value IsNot Nothing Then
                        ' Cell 8 gets an extra pass that strips any "-" left behind by the "="
                        ' form before the general filter runs.
                        DGV_ExtInventory.Rows(i).Cells(8).Value = DGV_ExtInventory.Rows(i).Cells(8).Value.ToString().Replace("-", "")
                        Dim number As String = DGV_ExtInventory.Rows(i).Cells(8).Value
                        If number <> Nothing Then
                            ' The loop walks the string as it was when the loop started, while
                            ' each Replace removes every copy of that character from number. A
                            ' repeated symbol is therefore cleared the first time it is seen, and
                            ' later sightings replace nothing.
                            For Each ch As Char In number
                                Select Case ch
                                    Case "0"c To "9"c, "."c
                                        ' skip
                                    Case Else
                                        Dim tempvar As String
                                        tempvar = ch
                                        number = number.Replace(tempvar, String.Empty)

                                End Select
                            Next
                        End If
                        ' Dots survive the filter wherever they occur. For example, "Rs. 1,200.50"
                        ' becomes ".1200.50" because the dot after Rs is kept.
                        DGV_ExtInventory.Rows(i).Cells(8).Value = number
                    End If
                    If DGV_ExtInventory.Rows(i).Cells(9).Value IsNot Nothing Then
                        Dim number As String = DGV_ExtInventory.Rows(i).Cells(9).Value
                        If number <> Nothing Then
                            For Each ch As Char In number
                                Select Case ch
                                    Case "0"c To "9"c, "."c
                                        ' skip
                                    Case Else
                                        Dim tempvar As String
                                        tempvar = ch
                                        number = number.Replace(tempvar, String.Empty)

                                End Select
                            Next
                        End If
                        DGV_ExtInventory.Rows(i).Cells(9).Value = number
                    End If
                Next
            Catch ex As Exception

            End Try

            ' This sets the alignment in the grid only. The sheet's alignment is set separately
            ' after the paste.
            DGV_ExtInventory.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_ExtInventory.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Base name for the extract sheet, passed through ListOfSheetNames before use.
            GFName = "InvTrans_Extract"
            If DGV_ExtInventory.RowCount = 0 Then
                ' Worksheets.Add takes Before and After as its arguments. Passing the active sheet
                ' as the second one places the new sheet right after it and makes the new sheet
                ' active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Sheet_Name As String = GFName

                Try
                    ' The base name goes through ListOfSheetNames, and its result becomes the
                    ' sheet name. If the rename throws, the sheet keeps Excel's default name.
                    Dim Sheet As String = ListOfSheetNames(Sheet_Name)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Sheet
                Catch ex As Exception

                End Try

            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Sheet_Name As String = GFName

                Try
                    Dim Sheet As String = ListOfSheetNames(Sheet_Name)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Sheet
                Catch ex As Exception

                End Try


                Try
                    Delimiters()
                Catch ex As Exception

                End Try


                ' Headers are written cell by cell from the grid's HeaderText, with grid column y1
                ' going to sheet column y1 + 1. The grid's column order therefore fixes the layout
                ' that the header scans below search.
                For y1 As Integer = 0 To DGV_ExtInventory.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, y1 + 1) = DGV_ExtInventory.Columns(y1).HeaderText.ToString

                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                ' Missing.Value fills Range's optional second cell argument, so Range("A1",
                ' misValue) addresses A1 alone.
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid is copied without headers through the clipboard, which replaces
                    ' whatever the user had there and is cleared after the paste.
                    DGV_ExtInventory.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_ExtInventory.SelectAll()
                    ' Because SelectAll precedes it, GetClipboardContent returns every grid cell
                    ' as tab-separated text with one line per row. The paste below splits the tabs
                    ' back into columns.
                    Dim tmp = TryCast(DGV_ExtInventory.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(tmp, TextDataFormat.UnicodeText)


                    'Data  paste
                    .Range("A2" & ":" & ConvertToLetter(DGV_ExtInventory.ColumnCount) & DGV_ExtInventory.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlSheet)
                ' Tab colour index 33, the frozen header row and the bold centred header match the
                ' Stock Item List sheet built by Inventory_StackItems.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before FreezePanes keeps the header row fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select() 'VERTICAL ALLIGNMENT FOR A1 CELL
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                For TtColHdr As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, TtColHdr + 1).entirecolumn.select()     ' Select Particular Column

                    ' Autofit can make long text columns very wide, so any column wider than 80 is
                    ' capped at 80 and wrapped.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, TtColHdr + 1).entirecolumn.WrapText = True       ' Wrap the text
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, TtColHdr + 1).select()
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
                    ' Column A holds the dates, and columns D, E and F are grid columns 3 to 5
                    ' (quantity, unit and rate).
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
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                ' Screen updating is switched off again before the header scans, although it has
                ' been off since the start of the method.
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' This pass right-aligns any OrderDate or OrderNo column among the first 20
                ' headers. The pass below then deletes columns with those same headers.
                For i1 As Integer = 20 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1).Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i1).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1).Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i1).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If

                Next
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The scan runs right to left so that deleting a column does not shift columns
                ' still to be checked. Only the first 20 header cells are examined, and a match
                ' must equal the header text exactly.
                For i1 As Integer = 20 To 1 Step -1
                    ' Each If re-reads the cell at i1 after a possible delete by the If before it.
                    ' When two matching headers sit side by side, the column that slides into i1
                    ' can be removed in the same pass.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i1).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i1).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1).Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i1).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1).Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i1).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i1).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1).Value = "PartyName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i1).Select()
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                Next
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select()


            ' The progress bar closes here, before the file cleanup and the sheet filtering, which
            ' run without it.
            GlobalVariable1.EndProgressBar()
            Try
                ' This removes the file the fallback parse may have written. File.Exists skips the
                ' delete when the string parse succeeded and no file was made.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" + "test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" + "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter with no arguments turns on filter arrows for the data region around
                ' A1. The criteria-based AutoFilter further down then applies the ledger filter.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Try

                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                If DGV_ExtInventory.RowCount = 0 Then
                    ' An empty result leaves only this message on the sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try
            Del_EmpCol()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The full extract's name is kept so that sheet can be deleted once the filtered copy
            ' exists.
            Inv_DeletedShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Catch ex As Exception

        End Try
        'THIS PROCEDURE IS USED TO EXTRACT ALL VISIBLE CELLS AND PASTE THEM TO NEW SHEET
        Try
            ' UsedRange.Address returns an absolute A1 reference such as $A$1:$O$41, which is
            ' passed back to Range so the filter covers the whole used area.
            Dim LAddress_Value = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
            ' Field 2 is column B, which holds the ledger name from grid cell 1. Only rows whose
            ' ledger name equals the selected ledger stay visible, and Excel treats * and ? in the
            ' criteria as wildcards.
            Globals.ThisAddIn.Application.ActiveSheet.Range("" & LAddress_Value & "").AutoFilter( _
                Field:=2, Criteria1:="" & SelectedLedgerName & "")
            Try

                LV_LoadGlobalVariables()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Only visible cells are copied, so the new sheet receives the header row plus the
                ' matching rows, packed together.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeVisible).Copy()
                ' The name is read while the full extract is still active, before Sheets.Add
                ' switches to the new sheet.
                Dim curSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

                ' E.g. a sheet named InvTrans_Extract becomes InvTrans_Extract_EC. Anything longer
                ' than Excel's 31-character sheet-name limit falls back to ExtractVisibleCells.
                Dim gFName1 As String = curSheetName.Replace("$", "")
                gFName1 = gFName1 + "_EC"
                ' Excel rejects sheet names longer than 31 characters.
                If gFName1.Length > 31 Then gFName1 = "ExtractVisibleCells"
                ' ListOfSheetNames runs after the length check, and whatever it returns is the
                ' name given to the new sheet.
                gFName1 = ListOfSheetNames(gFName1)
                ' The new sheet goes right after the full extract and becomes active, so the Paste
                ' and rename that follow apply to it.
                Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                ' The paste comes before the rename, so a rejected name still leaves the data on
                ' the new sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.ActiveSheet.Name = gFName1
                ' This ends Excel's copy mode, which removes the marquee around the copied range
                ' on the full extract.
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' With alerts off, Excel deletes the full extract without asking for confirmation. The
            ' filtered copy then becomes the sheet recorded in Inv_DeletedShtName.
            Globals.ThisAddIn.Application.Sheets(Inv_DeletedShtName).Delete()
            Inv_DeletedShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Catch ex As Exception

        End Try

        ' The early Exit Sub paths never reach this point. Errors swallowed by the outer handler
        ' still fall through to filtering and classifying.
        Classify_LedgerName()
    End Sub

    ''' <summary>
    ''' Inventory Ledgers on the Extract tab: one Inventory_Transaction run, and so one filtered sheet,
    ''' for each ledger chosen in the Group, Ledger or Containing list (ListOfLedgers, filled by OK).
    ''' </summary>
    Private Sub Extract_InventoryLedgers()
        ' Inventory_Transaction always sends the pickers' period, so with the period set in Tally
        ' chosen they first take the active financial year.
        If Rb_TallyGateway1.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
        End If
        ' .Date drops the time part, so the same day can serve as both start and end. For example,
        ' a start of 1 April at 10:00 and an end of 1 April at 09:00 are accepted.
        If Dtp_StartDate1.Value.Date > Dtp_EndDate1.Value.Date Then
            MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' This check comes after the date check, so an inverted period is reported first even when
        ' no ledger is selected.
        If ListOfLedgers.Count = 0 Then
            MessageBox.Show("Please select at least one ledger", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        For Each LedgerName As String In ListOfLedgers
            ' SelectedLedgerName is the only input that changes between runs.
            ' Inventory_Transaction reads it for both the Tally request and the sheet filter.
            SelectedLedgerName = LedgerName
            ' Each run adds its own extract sheet and ends with Classify_LedgerName. An early
            ' return inside a run comes back here, and the loop continues with the next ledger.
            Inventory_Transaction()
        Next
        ' Runs that finish normally leave screen updating off, so it is turned back on once here,
        ' after the last ledger, along with a final progress-bar close.
        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
