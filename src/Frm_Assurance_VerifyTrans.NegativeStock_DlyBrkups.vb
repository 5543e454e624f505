' Builds a transaction listing for the one stock item in Selected_StockItem and turns it into a
' formatted Excel worksheet. An XML export request for all vouchers is sent, and the response is
' cleaned and parsed into DGV_InventoryTab rows, one per ledger or inventory line. The shared
' TotRowCnt, Ary_TotRowCnt and StockItemName let rows of vouchers with no stock item be blanked.
' Ledger parent and primary group are optionally added over ODBC, amounts are reduced to bare
' numbers, and the grid is pasted into a new sheet. That sheet is pruned, filtered to the item,
' passed through the stock computations, recoloured and renamed after the item.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.Constants

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the form's checkboxes, Selected_StockItem and the shared fields declared elsewhere in
    ''' the class, and leaves a new active sheet. Each early exit calls EndProgressBar. Nearly every
    ''' step sits in its own Try with an empty Catch, so a failing step is skipped and the steps
    ''' after it still run. Only the handlers around the connection step, the XML parsing block and
    ''' the whole body stop the run.
    ''' </summary>
    Private Sub NegativeStock_DlyBrkups()
        ' Alerts and screen updating stay off for the whole run. The connection-error handler
        ' turns screen updating back on, and the outermost handler restores both settings.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try

            Dim XMLPath As String = Nothing
            ' RequestXML is a shared field. It is cleared and then filled with the request text
            ' before Response_TallyRequest is called.
            RequestXML = Nothing

            Try


                ' The request asks for the voucher collection exported as XML. The FETCH element
                ' lists the extra fields to return with each voucher. Each Chr(34) adds a double
                ' quote, so the COLLECTION attributes end up properly quoted, for example
                ' ISMODIFY="No".
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" + Chr(34) + "List of All Sales Vouchers" + Chr(34) + " ISMODIFY=" + Chr(34) + "No" + Chr(34) + " ISFIXED=" + Chr(34) + "No" + Chr(34) + " ISINITIALIZE=" + Chr(34) + "No" + Chr(34) + " ISOPTION=" + Chr(34) + "No" + Chr(34) + " ISINTERNAL=" + Chr(34) + "No" + Chr(34) + "><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                XMLPath = Nothing
                ' XMLPath holds the response text itself rather than a file location; later it is
                ' parsed through a StringReader. Any exception here or in the request building
                ' goes to the handler below, which reports a connection error and leaves the sub.
                XMLPath = Response_TallyRequest()

                Try
                    ' Every question mark in the response is deleted, wherever it occurs,
                    ' including inside element values. If the response is Nothing, Replace throws,
                    ' the empty Catch swallows it, and XMLPath stays Nothing for the check further
                    ' down.
                    XMLPath = XMLPath.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' On a failed request the progress bar is closed, screen updating is restored and
                ' the message is shown with the exception text. The sub then exits before the grid
                ' is touched, so rows from an earlier run remain in DGV_InventoryTab.
                EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True : MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
            End Try

            Try
                ' Clearing first matters because later code finds the current voucher's rows by
                ' counting back from RowCount. Stale rows would also be pasted into the sheet.
                DGV_InventoryTab.Rows.Clear()
            Catch ex As Exception
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic a String compared with Nothing is also equal when it is empty, so an
            ' empty response ends the run here as well as a missing one.
            If XMLPath = Nothing Then EndProgressBar() : Exit Sub
            Dim input As String
            Dim pattern As Regex
            Dim output As String
            Try
                input = XMLPath
                ' Escaped CR/LF and &quot; entities are deleted rather than replaced.
                ' Multi-line narrations run together and quotes vanish from text values.
                pattern = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' The entities are removed from the raw text before parsing. That way they never
                ' become characters inside InnerText values read later.
                output = pattern.Replace(input, "")
                XMLPath = output
            Catch ex As Exception
            End Try


            Try
                ' Form feed is not a permitted character in XML 1.0. Left in place it would make
                ' XmlDocument.Load reject the whole response, so it is turned into a space first.
                XMLPath = XMLPath.Replace(vbFormFeed, " ")
            Catch ex As Exception
            End Try

            Try

                Dim xDoc As New XmlDocument

                Try
                    ' The fallback runs when the text cannot be parsed directly. GetNewXMLFile is
                    ' given the text, and the document is then loaded from test_Db.XML under
                    ' pfFolderPath. That file is deleted near the end of the sub. If the fallback
                    ' load also throws, the handler at the end of this block shows the message and
                    ' exits.
                    xDoc.Load(New System.IO.StringReader(XMLPath))
                Catch ex As Exception
                    GetNewXMLFile(XMLPath)
                    xDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim xNodes1 As XmlNodeList
                ' The XPath is absolute, so only VOUCHER elements at exactly this depth are
                ' processed. If none match, the loop does nothing, the grid stays empty and the
                ' sheet later shows "No Records Found".
                xNodes1 = xDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                For Each xNode1 As XmlNode In xNodes1

                    ' These are declared inside the loop, so every voucher starts with all fields
                    ' Nothing. Each field is read in its own Try. When an element is absent,
                    ' SelectSingleNode returns Nothing and reading InnerText throws, so that one
                    ' field simply stays Nothing.
                    Dim Vtyp As String = Nothing, Vtype As String = Nothing, VDate As String = Nothing, VNum As String = Nothing, PartyName As String = Nothing, Narration As String = Nothing, InvoiceNo As String = Nothing, InvoiceDt As String = Nothing, InvoiceDate1 As String = Nothing, Prty As String = Nothing
                    Try
                        Vtype = xNode1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' Payroll vouchers add no rows. The jump lands at the cleanup label, where
                        ' TotRowCnt and Ary_TotRowCnt are reset for the next voucher.
                        If Vtype = "Payroll" Then GoTo gt
                    Catch ex As Exception
                    End Try
                    Try
                        VDate = xNode1.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        VNum = xNode1.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        PartyName = xNode1.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        Narration = xNode1.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        InvoiceNo = xNode1.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        InvoiceDt = xNode1.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        If InvoiceDt <> Nothing Or InvoiceDt <> "" Then
                            ' Dates arrive as eight digits, year then month then day. For
                            ' "20230415" the pieces are "15", "04" and "2023". CDate("15/04/2023")
                            ' may succeed or throw depending on locale, but either way the value
                            ' becomes "15 " & getMonthName("04") & " 2023". A string shorter than
                            ' eight characters makes Substring throw inside the Catch as well,
                            ' which ends the whole run through the parsing handler.
                            InvoiceDate1 = CDate(InvoiceDt.Substring(6, 2) & "/" & InvoiceDt.Substring(4, 2) & "/" & InvoiceDt.Substring(0, 4))
                            InvoiceDate1 = InvoiceDt.Substring(6, 2) & " " & getMonthName(InvoiceDt.Substring(4, 2)) & " " & InvoiceDt.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        InvoiceDate1 = InvoiceDt.Substring(6, 2) & " " & getMonthName(InvoiceDt.Substring(4, 2)) & " " & InvoiceDt.Substring(0, 4)
                    End Try
                    Dim VDate1 As String = Nothing
                    Try
                        If VDate <> Nothing Or VDate <> "" Then
                            ' Same conversion as the invoice date. VDate1 is the text written to
                            ' column 0 of every row the voucher produces.
                            VDate1 = CDate(VDate.Substring(6, 2) & "/" & VDate.Substring(4, 2) & "/" & VDate.Substring(0, 4))
                            VDate1 = VDate.Substring(6, 2) & " " & getMonthName(VDate.Substring(4, 2)) & " " & VDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        VDate1 = VDate.Substring(6, 2) & " " & getMonthName(VDate.Substring(4, 2)) & " " & VDate.Substring(0, 4)
                    End Try

                    ' Manufacturing vouchers are handled only through their inventory lists. They
                    ' skip all three ledger sections below and jump to the cleanup label once
                    ' their rows are written.
                    If Vtype = "Mfg Journal" Then
                        Dim Mfg_StockItemNames_In As String = ""

                        Try
                            ' The OUT list is searched first, and only for a line whose
                            ' STOCKITEMNAME equals Selected_StockItem exactly, case included. The
                            ' first match writes one row and jumps out of both the loop and the
                            ' Try. In that case the IN list is never examined for this voucher.
                            Dim IE_In As XmlNodeList = xNode1.SelectNodes("INVENTORYENTRIESOUT.LIST")
                            For Each xIE_In As XmlNode In IE_In
                                Mfg_StockItemNames_In = xIE_In.SelectSingleNode("STOCKITEMNAME").InnerText
                                If Mfg_StockItemNames_In = Selected_StockItem Then 'setdgv
                                    ' Every added row bumps TotRowCnt and records the new count,
                                    ' so Ary_TotRowCnt holds 1, 2, 3 and so on for this voucher.
                                    ' The cleanup step uses those numbers as offsets from the
                                    ' bottom of the grid.
                                    DGV_InventoryTab.Rows.Add()
                                    TotRowCnt += 1
                                    Ary_TotRowCnt.Add(TotRowCnt)
                                    'vch date
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(0).Value = VDate1
                                    'vch type
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(7).Value = Vtype
                                    'vch number
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(8).Value = VNum
                                    'party name
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = Mfg_StockItemNames_In


                                    Dim Amt1 As String = ""
                                    Try
                                        Amt1 = xIE_In.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    'main ledger
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(1).Value = Vtype
                                    'goods narration
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(11).Value = Vtype

                                    Try
                                        ' Negative amounts go to column 9 and positive ones to
                                        ' column 10. For "-1500.00" the dash is removed, giving
                                        ' "1500.00" in column 9. With an "=", only the text after
                                        ' the first "=" is kept. " -₹ 800.00" loses "-₹ " and
                                        ' leaves " 800.00", whose leading space is removed by the
                                        ' later cleanup. Positive " ₹ 800.00" becomes "800.00" in
                                        ' column 10.
                                        If Amt1.Contains("-") Then
                                            If Amt1.Contains("=") Then
                                                Dim splitString As String() = Amt1.Split(New [Char]() {"="c})
                                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = splitString(1).Replace("-₹ ", "")
                                            Else
                                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = Amt1.Replace("-", "")
                                            End If
                                        Else
                                            If Amt1.Contains("=") Then
                                                Dim splitString As String() = Amt1.Split(New [Char]() {"="c})
                                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = splitString(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = Amt1
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    'item name
                                    Dim IE_StockItemName As String = "", IE_Qty As String = "", IE_Num As String = "", IE_UOM As String = "", IE_Price As String = "", Qty As String = ""
                                    Try
                                        ' StockItemName is set only after all three reads succeed.
                                        ' A line missing ACTUALQTY or RATE leaves it unchanged,
                                        ' which can mark the voucher as having no stock item at
                                        ' the cleanup step.
                                        IE_StockItemName = xIE_In.SelectSingleNode("STOCKITEMNAME").InnerText
                                        IE_Qty = xIE_In.SelectSingleNode("ACTUALQTY").InnerText
                                        IE_Price = xIE_In.SelectSingleNode("RATE").InnerText
                                        StockItemName = IE_StockItemName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ' Only the first number is kept, with its decimal part,
                                        ' and the unit is what remains after every number is
                                        ' stripped. For example, ACTUALQTY "10 Nos" gives IE_Num
                                        ' "10" and Qty " Nos", and a rate of "150.00/Nos" gives "150.00".
                                        IE_Num = Regex.Match(IE_Qty, "\d+(?:\.\d+)?").Value.ToString
                                        Qty = Regex.Replace(IE_Qty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        IE_Price = Regex.Match(IE_Price, "\d+(?:\.\d+)?").Value.ToString
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ' Any unit containing "Box" collapses to that word. For
                                        ' example "5 Boxes" gives " Boxes" after the digits are
                                        ' stripped, and that is stored as "Box".
                                        If Qty.Contains("Box") Then Qty = "Box"
                                    Catch ex As Exception
                                    End Try

                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(2).Value = IE_StockItemName
                                    ' A match in the OUT list puts its quantity in column 4, the
                                    ' same column that Sales ledgers use further down. The IN list
                                    ' uses column 3.
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(4).Value = IE_Num
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(5).Value = Qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(6).Value = IE_Price
                                    GoTo gt
                                End If
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' Reached only when no OUT line matched. Unlike the OUT loop, this one
                            ' does not stop at the first match, so every IN line for the selected
                            ' item adds its own row.
                            Dim IE_OUT As XmlNodeList = xNode1.SelectNodes("INVENTORYENTRIESIN.LIST")
                            For Each xIE_OUT As XmlNode In IE_OUT
                                Mfg_StockItemNames_In = xIE_OUT.SelectSingleNode("STOCKITEMNAME").InnerText
                                If Mfg_StockItemNames_In = Selected_StockItem Then 'setdgv
                                    DGV_InventoryTab.Rows.Add()
                                    TotRowCnt += 1
                                    Ary_TotRowCnt.Add(TotRowCnt)
                                    'vch date
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(0).Value = VDate1
                                    'vch type
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(7).Value = Vtype
                                    'vch number
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(8).Value = VNum
                                    'party name
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = Mfg_StockItemNames_In


                                    Dim Amt1 As String = ""
                                    Try
                                        Amt1 = xIE_OUT.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    'main ledger
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(1).Value = Vtype
                                    'goods narration
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(11).Value = Vtype

                                    Try
                                        If Amt1.Contains("-") Then
                                            If Amt1.Contains("=") Then
                                                Dim splitString As String() = Amt1.Split(New [Char]() {"="c})
                                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = splitString(1).Replace("-₹ ", "")
                                            Else
                                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = Amt1.Replace("-", "")
                                            End If
                                        Else
                                            If Amt1.Contains("=") Then
                                                Dim splitString As String() = Amt1.Split(New [Char]() {"="c})
                                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = splitString(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = Amt1
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    'item name
                                    Dim IE_StockItemName As String = "", IE_Qty As String = "", IE_Num As String = "", IE_UOM As String = "", IE_Price As String = "", Qty As String = ""
                                    Try
                                        IE_StockItemName = xIE_OUT.SelectSingleNode("STOCKITEMNAME").InnerText
                                        IE_Qty = xIE_OUT.SelectSingleNode("ACTUALQTY").InnerText
                                        IE_Price = xIE_OUT.SelectSingleNode("RATE").InnerText
                                        StockItemName = IE_StockItemName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        IE_Num = Regex.Match(IE_Qty, "\d+(?:\.\d+)?").Value.ToString
                                        Qty = Regex.Replace(IE_Qty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        IE_Price = Regex.Match(IE_Price, "\d+(?:\.\d+)?").Value.ToString
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If Qty.Contains("Box") Then Qty = "Box"
                                    Catch ex As Exception
                                    End Try

                                    'qty and num
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(2).Value = IE_StockItemName
                                    ' IN quantities land in column 3, the column that Purchase and
                                    ' Mfg Journal ledgers use below.
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = IE_Num
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(5).Value = Qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(6).Value = IE_Price

                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        ' Whether or not an IN line matched, the voucher skips the ledger and
                        ' inventory sections. Without a match it adds no rows, and the cleanup
                        ' step has nothing to blank.
                        GoTo gt
                    End If
                    Dim LedgerEntries As XmlNodeList = xNode1.SelectNodes("LEDGERENTRIES.LIST")
                    ' One row is added before any ledger is read, so every non-manufacturing
                    ' voucher yields at least one row. That row holds the date, type, number,
                    ' narration and order details even when the voucher has no ledger entries.
                    DGV_InventoryTab.Rows.Add()
                    TotRowCnt += 1
                    Ary_TotRowCnt.Add(TotRowCnt)
                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(0).Value = VDate1
                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(7).Value = Vtype
                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(8).Value = VNum
                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(13).Value = Narration
                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(14).Value = InvoiceNo
                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(15).Value = InvoiceDate1

                    ' j is shared by the three sections below and never reset between them. Only
                    ' the very first line found across all of them fills the pre-added row; every
                    ' later line adds a new row.
                    Dim j As Integer = 0
                    For Each xNode2 As XmlNode In LedgerEntries
                        If j = 0 Then

                            Dim LedName1 As String = "", Amt As String = "", LedNam As String = Nothing
                            Try
                                LedName1 = xNode2.SelectSingleNode("LEDGERNAME").InnerText
                                Amt = xNode2.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            Try
                                ' Cell 12 falls back to PARTYNAME only when PARTYLEDGER exists but
                                ' is empty. When the element is absent, the read throws and cell
                                ' 12 is left blank. Prty then keeps the value from an earlier
                                ' ledger line of the same voucher, and the later sections reuse
                                ' it.
                                Prty = xNode2.SelectSingleNode("TAXOBJECTALLOCATIONS.LIST/PARTYLEDGER").InnerText
                                If Prty = "" Then
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = PartyName
                                Else
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = Prty
                                End If
                            Catch ex As Exception
                            End Try

                            ' Column 1 holds the ledger name. The optional ODBC step later matches
                            ' it, case-insensitively, to fill the parent and primary group
                            ' columns.
                            DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(1).Value = LedName1

                            If Amt.Contains("-") Then
                                If Amt.Contains("=") Then
                                    Dim splitString As String() = Amt.Split(New [Char]() {"="c})
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = splitString(1).Replace("-₹ ", "")
                                Else
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = Amt.Replace("-", "")
                                End If
                            Else
                                If Amt.Contains("=") Then
                                    Dim splitString As String() = Amt.Split(New [Char]() {"="c})
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = splitString(1).Replace(" ₹ ", "")
                                Else
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = Amt
                                End If
                            End If
                        Else

                            ' Each extra ledger line gets its own row, repeating the date, type,
                            ' number and order details. Narration is written only on the first row
                            ' of the voucher.
                            DGV_InventoryTab.Rows.Add()
                            TotRowCnt += 1
                            Ary_TotRowCnt.Add(TotRowCnt)
                            'vch date
                            DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(0).Value = VDate1
                            'vch type
                            DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(7).Value = Vtype
                            'vch number
                            DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(8).Value = VNum
                            DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(14).Value = InvoiceNo
                            DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(15).Value = InvoiceDate1

                            Dim LedName1 As String = "", Amt As String = "", LedNam As String = Nothing
                            Try
                                LedName1 = xNode2.SelectSingleNode("LEDGERNAME").InnerText
                                Amt = xNode2.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            Try
                                Prty = xNode2.SelectSingleNode("TAXOBJECTALLOCATIONS.LIST/PARTYLEDGER").InnerText
                                If Prty = "" Then
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = PartyName
                                Else
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = Prty
                                End If
                            Catch ex As Exception
                            End Try

                            DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(1).Value = LedName1
                            If Amt.Contains("-") Then
                                If Amt.Contains("=") Then
                                    Dim splitString As String() = Amt.Split(New [Char]() {"="c})
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = splitString(1).Replace("-₹ ", "")
                                Else
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = Amt.Replace("-", "")
                                End If
                            Else
                                If Amt.Contains("=") Then
                                    Dim splitString As String() = Amt.Split(New [Char]() {"="c})
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = splitString(1).Replace(" ₹ ", "")
                                Else
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = Amt
                                End If
                            End If

                        End If
                        j = j + 1
                    Next

                    Try
                        ' Because j carries on from the LEDGERENTRIES loop, these lines fill the
                        ' pre-added row only when that loop found nothing. Otherwise each of them
                        ' adds a new row.
                        Dim AllLedgerEntries As XmlNodeList = xNode1.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each xNode2 As XmlNode In AllLedgerEntries
                            If j = 0 Then

                                Dim LedName2 As String = "", Amt As String = "", ItemName As String = "", Qty As String = "", Num As String = "", Prc As String = "", UOM As String = "", InvNum As String = Nothing
                                Try
                                    LedName2 = xNode2.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt = xNode2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(1).Value = LedName2
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim splitString As String() = Amt.Split(New [Char]() {"="c})
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = splitString(1).Replace("-₹ ", "")
                                    Else
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    If Amt.Contains("=") Then
                                        Dim splitString As String() = Amt.Split(New [Char]() {"="c})
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = splitString(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = Amt
                                    End If
                                End If

                                Try
                                    'item name
                                    ItemName = xNode2.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    Qty = xNode2.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    Prc = xNode2.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    StockItemName = ItemName
                                Catch ex As Exception
                                End Try
                                'quantity       
                                Try
                                    Num = Regex.Match(Qty, "\d+(?:\.\d+)?").Value.ToString
                                    UOM = Regex.Replace(Qty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Prc = Regex.Match(Prc, "\d+(?:\.\d+)?").Value.ToString

                                Catch ex As Exception
                                End Try
                                Try
                                    If UOM.Contains("Box") Then UOM = "Box"
                                Catch ex As Exception
                                End Try
                                'main ledger
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(11).Value = LedName2
                                'item name
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(2).Value = ItemName


                                ' The quantity column is chosen by a case-sensitive substring test
                                ' on the ledger name, tried in this order. A name containing
                                ' "Purchase" or "Mfg Journal" fills column 3, and one containing
                                ' "Sales" fills column 4. A name with none of these leaves both
                                ' quantity columns empty, though unit and rate are still written.
                                If LedName2.Contains("Purchase") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = Num
                                ElseIf LedName2.Contains("Sales") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(4).Value = Num

                                ElseIf LedName2.Contains("Mfg Journal") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = Num
                                End If
                                'uom
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(5).Value = UOM
                                ' cost price
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(6).Value = Prc
                            Else
                                DGV_InventoryTab.Rows.Add()
                                TotRowCnt += 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                'vch date
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(0).Value = VDate1
                                'vch type
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(7).Value = Vtype
                                'vch number
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(8).Value = VNum

                                ' Prty may still be Nothing here when no PARTYLEDGER was read.
                                ' Nothing compares equal to "" in Visual Basic, so the voucher's
                                ' PARTYNAME is used in that case.
                                If Prty = "" Then
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = PartyName
                                Else
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = Prty
                                End If

                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(14).Value = InvoiceNo
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(15).Value = InvoiceDate1


                                Dim LedName2 As String = "", Amt As String = "", ItemName As String = "", Qty As String = "", Num As String = "", Prc As String = "", UOM As String = "", InvNum As String = Nothing
                                Try
                                    LedName2 = xNode2.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt = xNode2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(1).Value = LedName2
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim splitString As String() = Amt.Split(New [Char]() {"="c})
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = splitString(1).Replace("-₹ ", "")
                                    Else
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    If Amt.Contains("=") Then
                                        Dim splitString As String() = Amt.Split(New [Char]() {"="c})
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = splitString(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = Amt
                                    End If
                                End If

                                Try
                                    'item name
                                    ItemName = xNode2.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    Qty = xNode2.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    Prc = xNode2.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    StockItemName = ItemName
                                Catch ex As Exception
                                End Try
                                'quantity       
                                Try
                                    Num = Regex.Match(Qty, "\d+(?:\.\d+)?").Value.ToString
                                    UOM = Regex.Replace(Qty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Prc = Regex.Match(Prc, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    If UOM.Contains("Box") Then UOM = "Box"
                                Catch ex As Exception
                                End Try

                                'main ledger
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(11).Value = LedName2
                                'item name
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(2).Value = ItemName
                                If LedName2.Contains("Purchase") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = Num
                                ElseIf LedName2.Contains("Sales") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(4).Value = Num

                                ElseIf LedName2.Contains("Mfg Journal") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = Num
                                End If
                                'uom
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(5).Value = UOM
                                ' cost price
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(6).Value = Prc
                            End If

                            j = j + 1
                        Next

                    Catch ex As Exception
                    End Try


                    Try
                        ' AC collects the accounting allocations of all inventory lines into one
                        ' flat list. Each allocation is paired by position with an inventory line:
                        ' the first allocation with the first line, the second with the second,
                        ' and so on.
                        Dim AllInventoryEntries As XmlNodeList = xNode1.SelectNodes("ALLINVENTORYENTRIES.LIST")

                        Dim AC As XmlNodeList = xNode1.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        Dim intj As Integer = 0
                        Dim Mfg_StockItemNames As String = ""
                        Dim Mfg_Num As String = ""
                        Dim Mfg_UntQty As String = "", Mfg_Qty As String = ""
                        Dim Mfg_CstPrcNum As String = ""
                        Dim Mfg_StockItemNames1 As String = ""
                        For Each xAC As XmlNode In AC
                            intj = intj + 1
                            ' The Exit For means only index intj - 1 is read. When there are more
                            ' allocations than inventory lines, the loop body does not run and the
                            ' item fields keep the previous pair's values. For example, with two
                            ' lines and three allocations, the third allocation repeats the second
                            ' line's item, quantity and rate.
                            For i = intj - 1 To AllInventoryEntries.Count - 1
                                Mfg_StockItemNames = "" : Mfg_Num = "" : Mfg_CstPrcNum = "" : Mfg_UntQty = ""
                                Mfg_StockItemNames1 = "" : Mfg_Qty = ""
                                Try
                                    Mfg_StockItemNames = AllInventoryEntries(i).SelectSingleNode("STOCKITEMNAME").InnerText
                                    Mfg_Qty = AllInventoryEntries(i).SelectSingleNode("ACTUALQTY").InnerText
                                    Mfg_CstPrcNum = AllInventoryEntries(i).SelectSingleNode("RATE").InnerText
                                    StockItemName = Mfg_StockItemNames

                                Catch ex As Exception
                                End Try
                                Try
                                    Mfg_Num = Regex.Match(Mfg_Qty, "\d+(?:\.\d+)?").Value.ToString
                                    Mfg_UntQty = Regex.Replace(Mfg_Qty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Mfg_CstPrcNum = Regex.Match(Mfg_CstPrcNum, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception
                                End Try
                                Try
                                    If Mfg_UntQty.Contains("Box") Then Mfg_UntQty = "Box"
                                Catch ex As Exception
                                End Try
                                Exit For
                            Next
                            ' As in the sections above, j = 0 means nothing has filled the
                            ' pre-added row yet, so this allocation writes into it. The party name
                            ' and order details are already there from when the row was added.
                            If j = 0 Then
                                Dim Mfg_LedName As String = "", Mfg_Amt As String = ""
                                Try
                                    Mfg_LedName = xAC.SelectSingleNode("LEDGERNAME").InnerText
                                    Mfg_Amt = xAC.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                'main ledger
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(1).Value = Mfg_LedName
                                'goods narration
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(11).Value = Mfg_LedName
                                'item name
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(2).Value = Mfg_StockItemNames
                                'num
                                If Mfg_LedName.Contains("Purchase") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = Mfg_Num
                                ElseIf Mfg_LedName.Contains("Sales") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(4).Value = Mfg_Num

                                ElseIf Mfg_LedName.Contains("Mfg Journal") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = Mfg_Num
                                End If
                                'uom
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(5).Value = Mfg_UntQty
                                ' cost price
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(6).Value = Mfg_CstPrcNum
                                If Mfg_Amt.Contains("-") Then
                                    If Mfg_Amt.Contains("=") Then
                                        Dim splitString As String() = Mfg_Amt.Split(New [Char]() {"="c})
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = splitString(1).Replace("-₹ ", "")
                                    Else
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = Mfg_Amt.Replace("-", "")
                                    End If
                                Else
                                    If Mfg_Amt.Contains("=") Then
                                        Dim splitString As String() = Mfg_Amt.Split(New [Char]() {"="c})
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = splitString(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = Mfg_Amt
                                    End If
                                End If
                            Else
                                ' Each further allocation becomes its own row, with the party name
                                ' resolved from Prty or PARTYNAME as in the ledger section.
                                DGV_InventoryTab.Rows.Add()
                                TotRowCnt += 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                'vch date
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(0).Value = VDate1
                                'vch type
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(7).Value = Vtype
                                'vch number
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(8).Value = VNum
                                'party name
                                If Prty = "" Then
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = PartyName
                                Else
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(12).Value = Prty
                                End If
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(14).Value = InvoiceNo
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(15).Value = InvoiceDate1

                                Dim Mfg_LedName As String = "", Mfg_Amt As String = ""
                                Try
                                    Mfg_LedName = xAC.SelectSingleNode("LEDGERNAME").InnerText
                                    Mfg_Amt = xAC.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                'main ledger
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(1).Value = Mfg_LedName
                                'goods narration
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(11).Value = Mfg_LedName
                                'item name
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(2).Value = Mfg_StockItemNames
                                'num
                                If Mfg_LedName.Contains("Purchase") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = Mfg_Num
                                ElseIf Mfg_LedName.Contains("Sales") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(4).Value = Mfg_Num

                                ElseIf Mfg_LedName.Contains("Mfg Journal") Then
                                    'num qty
                                    DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(3).Value = Mfg_Num
                                End If
                                'uom
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(5).Value = Mfg_UntQty
                                ' cost price
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(6).Value = Mfg_CstPrcNum
                                If Mfg_Amt.Contains("-") Then
                                    If Mfg_Amt.Contains("=") Then
                                        Dim splitString As String() = Mfg_Amt.Split(New [Char]() {"="c})
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = splitString(1).Replace("-₹ ", "")
                                    Else
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(9).Value = Mfg_Amt.Replace("-", "")
                                    End If
                                Else
                                    If Mfg_Amt.Contains("=") Then
                                        Dim splitString As String() = Mfg_Amt.Split(New [Char]() {"="c})
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = splitString(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - 1).Cells(10).Value = Mfg_Amt
                                    End If
                                End If
                            End If
                            j = j + 1
                        Next
                    Catch ex As Exception
                    End Try

gt:
                    'item name and stock category
                    Try


                        ' StockItemName is still empty when none of this voucher's inventory lines
                        ' was read completely. Its rows are then blanked in all eighteen columns
                        ' but not removed, so the grid keeps its row count.
                        If StockItemName = "" Then
                            For i = 0 To Ary_TotRowCnt.Count - 1
                                Dim ix = Ary_TotRowCnt(i)
                                ' Offsets count back from the end. If the grid has 10 rows and
                                ' this voucher added 3, the offsets 1, 2 and 3 clear rows 9, 8 and
                                ' 7, which are exactly the rows added for this voucher.
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(0).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(1).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(2).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(3).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(4).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(5).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(6).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(7).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(8).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(9).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(10).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(11).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(12).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(13).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(14).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(15).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(16).Value = ""
                                DGV_InventoryTab.Rows(DGV_InventoryTab.RowCount - ix).Cells(17).Value = ""
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    ' These resets keep the blanking step limited to one voucher. Without them,
                    ' the next voucher's offsets would reach back into rows that belong to earlier
                    ' vouchers.
                    StockItemName = ""
                    TotRowCnt = 0
                    Ary_TotRowCnt.Clear()
                Next
            Catch ex As Exception
                ' Any error that escapes a voucher ends the whole run after the message, with
                ' screen updating restored. Rows already added stay in the grid but are not
                ' exported.
                EndProgressBar() : MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Globals.ThisAddIn.Application.ScreenUpdating = True : Exit Sub

            End Try

            'stock category column
            If Chk_Inv_Parent.Checked = True Or Chk_Inv_PrimaryGrp.Checked = True Then
                Try
                    Dim Odbccon As New Odbc.OdbcConnection
                    Dim dTable1 As New DataTable

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each
                        ' picks its own DSN. For any other size no connection string is set, Open
                        ' throws, and the lookup is skipped by the outer Catch.
                        If IntPtr.Size = 4 Then
                            Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try
                    Dim SQL_Query1 As String = ""
                    SQL_Query1 = ""
                    SQL_Query1 = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' Open is outside the inner Try, so a failed connection goes straight to the
                    ' outer Catch. Columns 16 and 17 then stay empty. The Finally closes the
                    ' connection even if Fill throws.
                    Odbccon.Open()
                    Try
                        Dim dAdapter1 As New Odbc.OdbcDataAdapter(SQL_Query1, Odbccon)
                        dAdapter1.Fill(dTable1)
                    Finally
                        Odbccon.Close()
                    End Try

                    For Each ro As DataRow In dTable1.Rows

                        For i = 0 To DGV_InventoryTab.RowCount - 1
                            ' Every ledger row is compared with every grid row,
                            ' case-insensitively, on the ledger name in column 1. A later ledger
                            ' with the same name overwrites the parent and primary group written
                            ' by an earlier one.
                            If LCase(ro(0)) = LCase(DGV_InventoryTab.Rows(i).Cells(1).Value) Then
                                DGV_InventoryTab.Rows(i).Cells(16).Value = ro(1)
                                DGV_InventoryTab.Rows(i).Cells(17).Value = ro(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If

            'remove negative sign
            Try

                For i = 0 To DGV_InventoryTab.Rows.Count - 1
                    If DGV_InventoryTab.Rows(i).Cells(9).Value <> Nothing Then
                        ' Column 9 holds the outflow amounts; any remaining dash is removed first.
                        ' The character scan then reduces the text to digits and the decimal
                        ' point.
                        DGV_InventoryTab.Rows(i).Cells(9).Value = DGV_InventoryTab.Rows(i).Cells(9).Value.ToString.Replace("-", "")
                        Dim str As String = DGV_InventoryTab.Rows(i).Cells(9).Value
                        If str <> Nothing Then
                            Dim str1 As String = str
                            For y As Integer = 0 To str1.Length - 1
                                Dim c As Char = str1.Chars(y)
                                ' The scan walks a copy while removing from str. Each Replace
                                ' drops every occurrence of the character at once. For example " ₹
                                ' 1,23,456.50" loses the spaces, the currency symbol (a Unicode
                                ' symbol) and both commas (punctuation), leaving "123456.50".
                                If Char.IsLetter(c) = True Then
                                    str = str.Replace(c, String.Empty)
                                ElseIf Char.IsWhiteSpace(c) = True Then
                                    str = str.Replace(c, String.Empty)
                                ElseIf Char.IsSymbol(c) = True Then
                                    str = str.Replace(c, String.Empty)
                                ElseIf Char.IsPunctuation(c) = True Then
                                    If c = "." Then

                                    Else
                                        str = str.Replace(c, String.Empty)
                                    End If
                                End If
                            Next
                        End If

                        DGV_InventoryTab.Rows(i).Cells(9).Value = str
                    End If
                    ' Column 10 gets the same scan without the separate dash removal. A hyphen
                    ' counts as punctuation, though, so it is removed here too.
                    If DGV_InventoryTab.Rows(i).Cells(10).Value <> Nothing Then
                        Dim str As String = DGV_InventoryTab.Rows(i).Cells(10).Value
                        If str <> Nothing Then
                            Dim str1 As String = str
                            For y As Integer = 0 To str1.Length - 1
                                Dim c As Char = str1.Chars(y)
                                If Char.IsLetter(c) = True Then
                                    str = str.Replace(c, String.Empty)
                                ElseIf Char.IsWhiteSpace(c) = True Then
                                    str = str.Replace(c, String.Empty)
                                ElseIf Char.IsSymbol(c) = True Then
                                    str = str.Replace(c, String.Empty)
                                ElseIf Char.IsPunctuation(c) = True Then
                                    If c = "." Then

                                    Else
                                        str = str.Replace(c, String.Empty)
                                    End If
                                End If
                            Next
                        End If

                        DGV_InventoryTab.Rows(i).Cells(10).Value = str
                    End If
                Next
            Catch ex As Exception
            End Try

            ' Right alignment applies only in the grid; the worksheet gets its own alignment after
            ' the paste.
            DGV_InventoryTab.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_InventoryTab.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            If Rb_Inv_Details.Checked = True Then
                GFName = "SalesRegisterInventory_Details"
            End If

            ' This assignment runs whether or not Rb_Inv_Details is checked. GFName, which feeds
            ' the activity log and the sheet name, is therefore always Inventory_Transaction at
            ' this point.
            GFName = "Inventory_Transaction"

            Try
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try

                ' The activity-log fields are shared and are filled from the active workbook and
                ' sheet before the new sheet is added. Each read sits in its own Try, so a missing
                ' workbook leaves the earlier value in place.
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
                ALgReintFld = "Audit-Exceptions"

                TCAAT_AddTo_Table(1)
            Catch ex As Exception
            End Try

            If DGV_InventoryTab.RowCount = 0 Then
                ' An empty grid still gets a new sheet after the active one. It is named by
                ' ListOfSheetNames and later shows "No Records Found".
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sn As String = GFName

                Try
                    Dim ShtName As String = ListOfSheetNames(sn)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName
                Catch
                End Try

            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sn As String = GFName

                Try
                    Dim ShtName As String = ListOfSheetNames(sn)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ShtName
                Catch
                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception
                End Try

                For i1 = 0 To DGV_InventoryTab.Columns.Count - 1
                    ' Headers come from the grid's column HeaderText. Grid column n lands in sheet
                    ' column n + 1, so column 0 is A and column 9 is J. The option checks further
                    ' down find columns by these header texts.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1) = DGV_InventoryTab.Columns(i1).HeaderText.ToString
                Next
                Dim curWksht As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim myCriteria1 As Object = System.Reflection.Missing.Value
                With curWksht
                    .Range("A1", myCriteria1).EntireRow.Font.Bold = True
                    DGV_InventoryTab.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_InventoryTab.SelectAll()
                    ' The rows are moved through the system clipboard as tab-separated Unicode
                    ' text. This replaces whatever the user had copied, and the clipboard is
                    ' cleared after the paste.
                    Dim clipText As String = TryCast(DGV_InventoryTab.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(clipText, TextDataFormat.UnicodeText)

                    ' The target starts at row 2, under the headers, and ends at row RowCount + 1.
                    ' For 50 grid rows it ends on row 51, with the last column given by
                    ' ConvertToLetter of the column count.
                    .Range("A2:" & ConvertToLetter(DGV_InventoryTab.ColumnCount) & (DGV_InventoryTab.RowCount + 1), myCriteria1).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(curWksht)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
                ' long narrations grow downward instead of sideways.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.Select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select() : Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select() : Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Try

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
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The first 20 header cells are scanned. Any column titled OrderDate or OrderNo is
                ' right-aligned. Columns beyond the twentieth are not examined.
                Dim k As Integer = 20
                Do While k >= 1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select() : Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select() : Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                    k = k - 1
                Loop

            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim l As Integer = 20
                ' The scan runs from column 20 down to 1 because deleting a column shifts
                ' everything to its right one place left. Those columns have already been checked,
                ' so no unvisited column is skipped.
                Do While l >= 1
                    If Chk_Inv_PrimaryGrp.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, l).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(l).Select() : Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Chk_Inv_Parent.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, l).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(l).Select() : Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Chk_Inv_OrderNoDate.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, l).Value = "OrderDate" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(l).Select() : Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, l).Value = "OrderNo" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(l).Select() : Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Chk_Inv_Narration.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, l).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(l).Select() : Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Inv_PartyName.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, l).Value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(l).Select() : Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    l = l - 1
                Loop

            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select()

            Try
                ' This removes the fallback file written when the response could not be parsed
                ' directly, so a later run cannot load stale data from it.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 switches the filter state. Exceptions are swallowed, for
                ' example when there is nothing to filter.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            FreezeHeaderRow()
            Try
                If DGV_InventoryTab.RowCount = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    ' Exit Try leaves only this block. The steps below still run on the empty
                    ' sheet.
                    Exit Try
                End If
            Catch ex As Exception
            End Try
            Try
                ' These steps run in this order and set TCAAT_TrendlineStatus before the optional
                ' trendline dialog opens modally.
                EmpRow()
                TL_DeleteColumn()
                TL_BlankColumn()
                TCAAT_TrendlineStatus = "True"

                If Chk_Inv_TrendLine.Checked = True Then
                    Try
                        Dim TL_Inv As New Frm_Trendline()
                        TL_Inv.ShowDialog()
                    Catch ex As Exception
                    End Try
                End If


            Catch ex As Exception
            End Try
            If Chk_Inv_TrendLine.Checked = True Then
            Else
                ' Del_EmpCol runs only when the trendline option is off.
                Call Del_EmpCol()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try

                Dim f As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' Field 3 is the third column of the used range after all the deletions above, and
                ' it must equal the selected item exactly. Excel treats * and ? in the criterion
                ' as wildcards.
                Globals.ThisAddIn.Application.ActiveSheet.Range("" & f & "").AutoFilter(Field:=3, Criteria1:="" & Selected_StockItem & "")

                Try
                    Dim f1 As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim f2 As String = f1.Replace("$", "")
                    f2 = f2 & "_EC"
                    ' Excel limits sheet names to 31 characters. A longer name with "_EC" appended
                    ' is replaced by a fixed name before ListOfSheetNames is applied.
                    If f2.Length > 31 Then f2 = "ExtractVisibleCells"
                    Dim f3 As String = ListOfSheetNames(f2)
                    ' Only the visible, filtered cells are copied to a new sheet. The original is
                    ' deleted and the copy takes its name, so the sheet keeps its name but holds
                    ' only the header and the matching rows.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Copy()

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(f1))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Globals.ThisAddIn.Application.ActiveSheet.Name = f3
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Sheets(f1).Delete()
                        Globals.ThisAddIn.Application.Sheets(f3).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Name = f1
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                End Try
                ' This count includes the header row.
                StockItemTransactionCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select() : Globals.ThisAddIn.Application.Selection.Style = "Comma"
                ' The sheet letters here refer to the layout left after the column deletions, not
                ' to the grid's column positions.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").Select() : Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = xlRight
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:K").Select() : Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Dim ph As Object = Globals.ThisAddIn.Application.Selection
                ' End(xlToRight) stops before the first empty header cell, so formatting covers
                ' only the unbroken run of headers from A1.
                Dim xL As Object = Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)

                Globals.ThisAddIn.Application.ActiveSheet.Range(ph, xL).Select()
                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = xlSolid
                    .PatternColorIndex = xlAutomatic
                    .Color = 65535
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = xlCenter
                    .VerticalAlignment = xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                ' Order matters here. Once B is deleted, every later column shifts left, so K:L
                ' now holds what used to sit one column further right. Inserting the cut columns
                ' at B moves them to B and C and pushes the rest right again.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").Select()
                Globals.ThisAddIn.Application.Selection.Cut()
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try


            Try
                Act_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Act_SheetName is set from the active sheet before the three stock routines run.
                ' They run in this order on the sheet built above.
                Inventory_StackItems()
                Adding_OBCB()
                Computing_ClsValue()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Dim ph As Object = Globals.ThisAddIn.Application.Selection
                    Dim xL As Object = Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)
                    Globals.ThisAddIn.Application.ActiveSheet.Range(ph, xL).Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .PatternColorIndex = xlAutomatic
                        .Color = 65535
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = xlCenter
                        .VerticalAlignment = xlBottom
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = xlContext
                        .MergeCells = False
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Try
                        ' The used range starts at A1, so its row count is the number of the last
                        ' used row.
                        Dim lRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                        ' Cell D3 is copied into row 2 and into the last row, and G3 is copied the
                        ' same way. Those two rows are then made bold.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D3").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D" & lRow & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        Globals.ThisAddIn.Application.CutCopyMode = False


                        Globals.ThisAddIn.Application.ActiveSheet.Range("G3").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G" & lRow & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        Globals.ThisAddIn.Application.CutCopyMode = False

                        Globals.ThisAddIn.Application.Rows("2:2").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True

                        Globals.ThisAddIn.Application.Rows("" & lRow & ":" & lRow & "").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Catch ex As Exception
                    End Try

                    Try
                        Dim Rng As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                        Globals.ThisAddIn.Application.ActiveSheet.Range("M1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                        ' Rows whose value in field 13 is below zero are shown. The selection runs
                        ' from M1 down with End(xlDown), and only its visible cells get the new
                        ' font colour, which marks the negative entries. End(xlDown) stops at the
                        ' first blank cell in column M.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("" & "" & "" & Rng & "").AutoFilter(Field:=13, Criteria1:="<0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                        Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeVisible).Select()
                        Globals.ThisAddIn.Application.Selection.Font.Color = -16776961
                        Globals.ThisAddIn.Application.Selection.Font.TintAndShade = 0
                        Globals.ThisAddIn.Application.ActiveSheet.Range("M1").Select()
                        ' The second AutoFilter call removes the filter, so every row is visible
                        ' again. M1 is then returned to the automatic font colour, since the
                        ' header was recoloured along with the data.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("M1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.ColorIndex = xlAutomatic
                        Globals.ThisAddIn.Application.Selection.Font.TintAndShade = 0
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try


            Catch ex As Exception
            End Try
            Dim StockSheetName As String = Selected_StockItem
            ' The sheet takes the selected item's name, passed through REMOVEALPHANUMERIC, with
            ' spaces changed to underscores.
            StockSheetName = REMOVEALPHANUMERIC(StockSheetName)

            Try
                StockSheetName = StockSheetName.Replace(" ", "_")
                Globals.ThisAddIn.Application.ActiveSheet.Name = StockSheetName
            Catch ex As Exception
                StockSheetName = StockSheetName.Replace(" ", "_")
                ' If the name is refused, for example because a sheet with that name already
                ' exists, the current clock second (0 to 59) is appended. If that name fails too,
                ' the outer handler below reports the error.
                Globals.ThisAddIn.Application.ActiveSheet.Name = StockSheetName & "_" & Now.Second
            End Try
        Catch ex As Exception
            ' This is the last-resort handler. It restores both application settings that were
            ' turned off at the start, then shows the message and leaves.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Sub
        End Try
    End Sub
End Class
