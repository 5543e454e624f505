' Imports the vouchers of the chosen period from the accounting server's XML interface into a new
' Excel worksheet, with one row per ledger entry, per ledger entry with inventory, or per
' inventory accounting allocation. Monthly_All_InventoryTransaction sends a collection request,
' cleans the reply and parses it, then fills DGV_Display2 voucher by voucher. The form-level
' fields TotRowCnt, Ary_TotRowCnt and StockItemName track the rows of the current voucher and are
' reset after each one. When the matching options are on, the method can blank the rows of
' vouchers that have no stock item, and it can add each ledger's parent and primary group through
' an ODBC query. The grid is then cleaned, pasted below a header row, formatted and trimmed of
' columns for options that are off, and the form closes itself.
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.Odbc

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits Form

#Region "Monthly_All_InventoryTransaction"
    ''' <summary>
    ''' Runs the whole import in one pass in this order: request, parse, fill the grid, optional
    ''' ODBC lookup, paste into a new sheet, format, then close the form. Any exception that no
    ''' inner block catches lands in the final handler, which stops the progress bar, turns alerts
    ''' and screen updating back on, and shows the message.
    ''' </summary>
    Private Sub Monthly_All_InventoryTransaction()
        ' Alerts and redraws are turned off so that adding, renaming and deleting sheets and
        ' columns run without prompts or flicker. The error exits turn ScreenUpdating back on
        ' before they show a message.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Each exit path below calls EndProgressBar, whether it is the normal end, an empty
            ' reply, a connection error or a parse failure.
            STartProgressBar()
            Dim res As String = Nothing
            ' RequestXML is form-level state. It is cleared first so it holds only this run's
            ' request.
            RequestXML = Nothing

            Try
                ' Asks for a collection of Voucher objects limited by the from and to date
                ' variables, which are built from StartingYear and EndingYear. It fetches the
                ' address, date, party, ledger entries, narration and order fields. The ID names
                ' the collection defined in the TDL part of the same request.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & StartingYear & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & EndingYear & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Try
                    ' The request text is kept in gReSecFld, which is copied to ALgReSecFld before
                    ' TCAAT_AddTo_Table is called near the end.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                res = Nothing
                ' Response_TallyRequest takes no argument, so RequestXML and gReSecFld are set
                ' just before it. An exception thrown here reaches the handler below, which
                ' reports a connection error and leaves the method.
                res = Response_TallyRequest()
                Try
                    ' Every question mark in the reply is removed. When res is Nothing, Replace
                    ' throws, the catch leaves res as Nothing, and the check further down ends the
                    ' method.
                    res = res.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The progress bar is closed and screen updating is restored before the message,
                ' because the method exits right after it.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic a String compared with Nothing is also equal to an empty string. So
            ' a missing reply and an empty reply both end the method here, without any message.
            If res = Nothing Then
                EndProgressBar()
                Exit Sub
            Else
                Try
                    Dim input As String = res
                    ' Encoded line breaks and quote entities are removed as text before parsing.
                    ' Example: "Line1&#13;&#10;Line2" becomes "Line1Line2", so values read back on
                    ' one line.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = pattern.Replace(input, "")
                    res = result
                Catch ex As Exception
                End Try

                Try
                    ' Character U+0005 is a control character that XML 1.0 does not allow. It is
                    ' turned into a space here; otherwise Load would reject the whole document.
                    res = res.Replace(ChrW(&H5), " ")
                Catch ex As Exception
                End Try

                Try
                    Dim xmlDocument As XmlDocument = New XmlDocument
                    Try
                        ' Parsing from memory is tried first. If it fails, GetNewXMLFile is given
                        ' the reply and the document is read from test_Db.XML under pfFolderPath
                        ' instead. That file is deleted near the end of the method.
                        xmlDocument.Load(New StringReader(res))
                    Catch ex As Exception
                        GetNewXMLFile(res)
                        xmlDocument.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try

                    ' Each VOUCHER element under this absolute path becomes one group of grid
                    ' rows. If the path matches nothing, the loop does no work and the sheet added
                    ' later stays empty.
                    Dim treeNode As XmlNodeList = xmlDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' The per-voucher locals start as Nothing. Each read below has its own empty
                    ' catch, so a missing node leaves only that field Nothing and never stops the
                    ' other fields.
                    For Each Xnode As XmlNode In treeNode
                        Dim VDate As String = Nothing
                        Dim VType As String = Nothing
                        Dim VNo As String = Nothing
                        Dim VPty As String = Nothing
                        Dim VNrn As String = Nothing
                        Dim VTypeDate As String = Nothing
                        Dim VBPONo As String = Nothing
                        Dim VBPODate As String = Nothing
                        Dim VBPODate2 As String = Nothing

                        Try
                            ' The type is read first because it decides whether the voucher is
                            ' skipped.
                            VType = Xnode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' Payroll and Attendance vouchers jump straight to SkipVoucher before
                            ' any row is added. Ary_TotRowCnt is empty at that point, so the
                            ' inventory filter there blanks nothing. A voucher with no type node
                            ' leaves VType Nothing and is kept.
                            If VType = "Payroll" Or VType = "Attendance" Then GoTo SkipVoucher
                        Catch ex As Exception
                        End Try

                        Try
                            VDate = Xnode.SelectSingleNode("DATE").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            VNo = Xnode.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            VPty = Xnode.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' The narration is written only on the voucher's first row, in column
                            ' 12.
                            VNrn = Xnode.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' Only the first INVOICEORDERLIST.LIST child is read, both for the
                            ' order number and for its date.
                            VBPONo = Xnode.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            VBPODate = Xnode.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' Dates come as eight characters: the year in positions 0 to 3, the
                            ' month in 4 and 5, and the day in 6 and 7. The final text is the day,
                            ' getMonthName of the month digits, and the year, joined by spaces.
                            ' This holds whether or not CDate accepts the slash form, because the
                            ' catch builds the same string. A non-empty value shorter than eight
                            ' characters makes the catch's Substring throw as well, and that ends
                            ' the import through the outer handler.
                            If Not VBPODate Is Nothing AndAlso VBPODate <> "" Then
                                VBPODate2 = CDate(VBPODate.Substring(6, 2) & "/" & VBPODate.Substring(4, 2) & "/" & VBPODate.Substring(0, 4))
                                VBPODate2 = VBPODate.Substring(6, 2) & " " & getMonthName(VBPODate.Substring(4, 2)) & " " & VBPODate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            VBPODate2 = VBPODate.Substring(6, 2) & " " & getMonthName(VBPODate.Substring(4, 2)) & " " & VBPODate.Substring(0, 4)
                        End Try
                        Try
                            If Not VDate Is Nothing AndAlso VDate <> "" Then
                                ' The voucher DATE goes through the same conversion, so every row
                                ' of the voucher shows the same display date in column 0.
                                VTypeDate = CDate(VDate.Substring(6, 2) & "/" & VDate.Substring(4, 2) & "/" & VDate.Substring(0, 4))
                                VTypeDate = VDate.Substring(6, 2) & " " & getMonthName(VDate.Substring(4, 2)) & " " & VDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            VTypeDate = VDate.Substring(6, 2) & " " & getMonthName(VDate.Substring(4, 2)) & " " & VDate.Substring(0, 4)
                        End Try

                        ' Only direct LEDGERENTRIES.LIST children are taken here. Ledger entries
                        ' with inventory and inventory entries are read by the two loops that
                        ' follow.
                        Dim LE As XmlNodeList = Xnode.SelectNodes("LEDGERENTRIES.LIST")

                        ' One row is added up front for the voucher, and the first entry of any of
                        ' the three loops fills it. TotRowCnt counts the rows added for this
                        ' voucher. Ary_TotRowCnt records 1, 2, ..., n, so the filter at
                        ' SkipVoucher can find those rows by counting back from the bottom of the
                        ' grid.
                        DGV_Display2.Rows.Add()
                        TotRowCnt += 1
                        Ary_TotRowCnt.Add(TotRowCnt)

                        '1 Date
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = VTypeDate
                        ' Column layout used throughout: 0 date, 1 ledger, 2 stock item, 3
                        ' quantity number, 4 unit, 5 rate, 6 voucher type, 7 voucher number, 8
                        ' amounts that contain a minus sign, 9 other amounts, 10 ledger again on
                        ' inventory rows, 11 party, 12 narration, 13 order number, 14 order date,
                        ' 15 parent, 16 primary group.
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = VType
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = VNo
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = VPty
                        '3 Narration
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = VNrn

                        'VBPONo
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = VBPONo
                        'VBPODate
                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = VBPODate2

                        ' i counts the entries written for this voucher across all three entry
                        ' loops. It is never reset between those loops.
                        Dim i As Integer = 0

                        For Each LeNode As XmlNode In LE
                            If i = 0 Then
                                Dim LeName As String = ""
                                Dim LeAmt As String = ""

                                Try
                                    ' LEDGERNAME is read before AMOUNT. If LEDGERNAME is missing,
                                    ' the exception skips AMOUNT too and both stay empty, so the
                                    ' amount check below sees an empty string and writes it to
                                    ' column 9.
                                    LeName = LeNode.SelectSingleNode("LEDGERNAME").InnerText
                                    LeAmt = LeNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LeName
                                ' The sign decides the column. Amount text containing a minus sign
                                ' goes to column 8 with the sign removed, and any other text goes
                                ' to column 9. Example: -1500.00 goes to column 8 as 1500.00, and
                                ' 1500.00 goes to column 9 unchanged.
                                If LeAmt.Contains("-") Then
                                    If LeAmt.Contains("=") Then
                                        Dim ww() As String = LeAmt.Split("=")
                                        ' Only the text after the first equals sign is kept.
                                        ' Example: "x = -₹ 250" keeps " -₹ 250", and removing "-₹
                                        ' " leaves " 250". The digit filter near the end then
                                        ' drops the leading space.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = ww(1).Replace("-₹ ", "")
                                    Else
                                        ' Without an equals sign, every minus sign in the text is
                                        ' removed, not only a leading one.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LeAmt.Replace("-", "")
                                    End If
                                Else
                                    If LeAmt.Contains("=") Then
                                        Dim ww() As String = LeAmt.Split("=")
                                        ' For text without a minus sign, the marker " ₹ " with a
                                        ' space on each side is removed. Any other spacing is left
                                        ' for the digit filter near the end.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = ww(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LeAmt
                                    End If
                                End If
                            Else
                                ' Each later entry gets its own row. The voucher fields are
                                ' repeated on it, except the narration, which stays only on the
                                ' voucher's first row.
                                DGV_Display2.Rows.Add()
                                TotRowCnt += 1
                                Ary_TotRowCnt.Add(TotRowCnt)

                                '1 Date
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = VTypeDate
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = VType
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = VNo
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = VPty

                                'VBPONo
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = VBPONo
                                'VBPODate
                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = VBPODate2

                                Dim LeName As String = ""
                                Dim LeAmt As String = ""

                                Try
                                    LeName = LeNode.SelectSingleNode("LEDGERNAME").InnerText
                                    LeAmt = LeNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LeName
                                If LeAmt.Contains("-") Then
                                    If LeAmt.Contains("=") Then
                                        Dim ww() As String = LeAmt.Split("=")
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = ww(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LeAmt.Replace("-", "")
                                    End If
                                Else
                                    If LeAmt.Contains("=") Then
                                        Dim ww() As String = LeAmt.Split("=")
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = ww(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LeAmt
                                    End If
                                End If
                            End If
                            ' i is incremented for every entry, so the next entry of this loop or
                            ' of a later loop adds a new row.
                            i += 1
                        Next


                        Try
                            ' Entries here carry an amount and may hold inventory;
                            ' SelectSingleNode reads only the first INVENTORYALLOCATIONS.LIST. The
                            ' whole loop sits in one Try, so an exception from an unguarded grid
                            ' call stops the remaining entries of this voucher, but not the
                            ' voucher loop.
                            Dim ALE As XmlNodeList = Xnode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each ALeNode As XmlNode In ALE
                                ' Because i carries over from the ledger-entry loop, this branch
                                ' runs only for a voucher that has no LEDGERENTRIES.LIST children,
                                ' and then only for its first entry here.
                                If i = 0 Then

                                    Dim LeName As String = ""
                                    Dim LeAmt As String = ""
                                    Dim SItemName As String = ""
                                    Dim SItemQty As String = ""
                                    Dim SItemUnit As String = ""
                                    Dim SItemRate As String = ""
                                    Dim SItemNo As String = ""

                                    Try
                                        LeName = ALeNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LeAmt = ALeNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    ' The ledger and amount are handled as in the ledger-entry
                                    ' loop, and the inventory fields are added after them.
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LeName
                                    If LeAmt.Contains("-") Then
                                        If LeAmt.Contains("=") Then
                                            Dim ww() As String = LeAmt.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = ww(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LeAmt.Replace("-", "")
                                        End If
                                    Else
                                        If LeAmt.Contains("=") Then
                                            Dim ww() As String = LeAmt.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = ww(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LeAmt
                                        End If
                                    End If

                                    Try
                                        ' Name, quantity and rate are read in that order, and
                                        ' StockItemName is set only after all three succeed. So
                                        ' the filter treats a voucher as inventory only when some
                                        ' entry has all three nodes.
                                        SItemName = ALeNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                        SItemQty = ALeNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                        SItemRate = ALeNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                        StockItemName = SItemName
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' Example: quantity "12.5 Nos" gives SItemNo "12.5", because
                                        ' the first number is kept with its fraction. It gives
                                        ' SItemUnit " Nos", because the number is removed and
                                        ' surrounding spaces stay. Rate "250.75/Nos" gives "250.75".
                                        SItemNo = Regex.Match(SItemQty, "\d+(?:\.\d+)?").Value.ToString
                                        SItemUnit = Regex.Replace(SItemQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        SItemRate = Regex.Match(SItemRate, "\d+(?:\.\d+)?").Value.ToString
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ' Any unit containing Box collapses to Box. Example:
                                        ' quantity "5 Boxes" leaves the unit " Boxes", which
                                        ' becomes "Box".
                                        If SItemUnit.Contains("Box") Then SItemUnit = "Box"
                                    Catch ex As Exception
                                    End Try
                                    ' On inventory rows, column 10 repeats the ledger name next to
                                    ' the item, quantity, unit and rate in columns 2 to 5.
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = LeName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = SItemName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = SItemNo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = SItemUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = SItemRate

                                Else


                                    ' Same row layout as the first-entry branch; only the target
                                    ' row differs.
                                    DGV_Display2.Rows.Add()
                                    TotRowCnt += 1
                                    Ary_TotRowCnt.Add(TotRowCnt)

                                    '1 Date
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = VTypeDate
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = VType
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = VNo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = VPty

                                    'VBPONo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = VBPONo
                                    'VBPODate
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = VBPODate2

                                    Dim LeName As String = ""
                                    Dim LeAmt As String = ""
                                    Dim SItemName As String = ""
                                    Dim SItemQty As String = ""
                                    Dim SItemUnit As String = ""
                                    Dim SItemRate As String = ""
                                    Dim SItemNo As String = ""


                                    Try
                                        LeName = ALeNode.SelectSingleNode("LEDGERNAME").InnerText
                                        LeAmt = ALeNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LeName
                                    If LeAmt.Contains("-") Then
                                        If LeAmt.Contains("=") Then
                                            Dim ww() As String = LeAmt.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = ww(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LeAmt.Replace("-", "")
                                        End If
                                    Else
                                        If LeAmt.Contains("=") Then
                                            Dim ww() As String = LeAmt.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = ww(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LeAmt
                                        End If
                                    End If

                                    Try
                                        SItemName = ALeNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                        SItemQty = ALeNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                        SItemRate = ALeNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                        StockItemName = SItemName
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        SItemNo = Regex.Match(SItemQty, "\d+(?:\.\d+)?").Value.ToString
                                        SItemUnit = Regex.Replace(SItemQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        SItemRate = Regex.Match(SItemRate, "\d+(?:\.\d+)?").Value.ToString
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If SItemUnit.Contains("Box") Then SItemUnit = "Box"
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = LeName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = SItemName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = SItemNo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = SItemUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = SItemRate

                                End If
                                i += 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' The three entry lists share the counter i, so only the first entry
                            ' of the whole voucher fills the row added before the loops. Here wacc
                            ' is one flat list of every accounting allocation under every
                            ' inventory entry. Each allocation is paired with the inventory entry
                            ' that holds it (its parent node).
                            Dim ALEI As XmlNodeList = Xnode.SelectNodes("ALLINVENTORYENTRIES.LIST")
                            Dim wacc As XmlNodeList = Xnode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            Dim l As Integer = 0
                            Dim SItemName As String = ""
                            Dim SItemQty As String = ""
                            Dim SItemNo As String = ""
                            Dim SItemRate As String = ""
                            Dim SItemUnit As String = ""
                            ' For each allocation, its inventory entry is found by reference among
                            ' ALEI. That entry's item, quantity and rate are then parsed as in the
                            ' previous loop.
                            For Each wa As XmlNode In wacc
                                l += 1
                                ' Entries other than the one holding this allocation are passed
                                ' over, and Exit For ends this loop after reading that one.
                                For m = 0 To ALEI.Count - 1
                                    If ALEI(m) IsNot wa.ParentNode Then Continue For
                                    ' These fields are cleared before the reads, so an entry with
                                    ' a missing node yields blanks rather than the previous
                                    ' entry's values; the regex step then runs on empty text.
                                    SItemName = ""
                                    SItemQty = ""
                                    SItemRate = ""
                                    SItemUnit = ""
                                    Try
                                        ' Here the item data sit directly on the inventory entry,
                                        ' not under an INVENTORYALLOCATIONS.LIST child as in the
                                        ' previous loop.
                                        SItemName = ALEI(m).SelectSingleNode("STOCKITEMNAME").InnerText
                                        SItemQty = ALEI(m).SelectSingleNode("ACTUALQTY").InnerText
                                        SItemRate = ALEI(m).SelectSingleNode("RATE").InnerText
                                        ' As before, StockItemName is set only after the name,
                                        ' quantity and rate have all been read.
                                        StockItemName = SItemName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        SItemNo = Regex.Match(SItemQty, "\d+(?:\.\d+)?").Value.ToString
                                        SItemUnit = Regex.Replace(SItemQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        SItemRate = Regex.Match(SItemRate, "\d+(?:\.\d+)?").Value.ToString
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If SItemUnit.Contains("Box") Then SItemUnit = "Box"
                                    Catch ex As Exception
                                    End Try

                                    Exit For
                                Next
                                ' When no earlier entry used the voucher's first row, this
                                ' allocation fills it. Columns 1 and 10 both take the allocation's
                                ' ledger, and columns 2 to 5 take the item data of the entry that
                                ' holds it.
                                If i = 0 Then

                                    Dim LeName As String = ""
                                    Dim LeAmt As String = ""

                                    Try
                                        ' The ledger and amount come from the allocation itself,
                                        ' while the item data come from its parent entry, found
                                        ' above.
                                        LeName = wa.SelectSingleNode("LEDGERNAME").InnerText
                                        LeAmt = wa.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LeName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = LeName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = SItemName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = SItemNo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = SItemUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = SItemRate

                                    If LeAmt.Contains("-") Then
                                        If LeAmt.Contains("=") Then
                                            Dim ww() As String = LeAmt.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = ww(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LeAmt.Replace("-", "")
                                        End If
                                    Else
                                        If LeAmt.Contains("=") Then
                                            Dim ww() As String = LeAmt.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = ww(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LeAmt
                                        End If
                                    End If
                                Else
                                    ' Each later allocation adds a row that carries the same
                                    ' voucher fields, except the narration.
                                    DGV_Display2.Rows.Add()
                                    TotRowCnt += 1
                                    Ary_TotRowCnt.Add(TotRowCnt)

                                    '1 Date
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = VTypeDate
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = VType
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = VNo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = VPty

                                    'VBPONo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = VBPONo
                                    'VBPODate
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = VBPODate2

                                    Dim LeName As String = ""
                                    Dim LeAmt As String = ""

                                    Try
                                        LeName = wa.SelectSingleNode("LEDGERNAME").InnerText
                                        LeAmt = wa.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = LeName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = LeName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = SItemName
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = SItemNo
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = SItemUnit
                                    DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = SItemRate

                                    If LeAmt.Contains("-") Then
                                        If LeAmt.Contains("=") Then
                                            Dim ww() As String = LeAmt.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = ww(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = LeAmt.Replace("-", "")
                                        End If
                                    Else
                                        If LeAmt.Contains("=") Then
                                            Dim ww() As String = LeAmt.Split("=")
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = ww(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = LeAmt
                                        End If
                                    End If
                                End If
                                i += 1
                            Next
                        Catch ex As Exception
                        End Try

' Every voucher reaches this label, whether it was processed or skipped because of its type.
SkipVoucher:
                        '-----Table-----
                        Try
                            ' With the only-inventory option on, a voucher whose entries never set
                            ' StockItemName has all its rows cleared. StockItemName is empty at
                            ' the start of each voucher because it is cleared after the previous
                            ' one.
                            If Rb_mon_OnlyInventoryTrans.Checked Then
                                If StockItemName = "" Then
                                    For t = 0 To Ary_TotRowCnt.Count - 1
                                        Dim ct As Object = Ary_TotRowCnt(t)
                                        ' Ary_TotRowCnt holds 1 to n, so RowCount minus each value
                                        ' walks back over exactly the rows this voucher added.
                                        ' Example: with 3 rows added and RowCount 10, rows 9, 8
                                        ' and 7 are emptied. The rows are blanked, not removed.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(0).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(1).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(2).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(3).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(4).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(5).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(6).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(7).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(8).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(9).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(10).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(11).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(12).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(13).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(14).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(15).Value = ""
                                        DGV_Display2.Rows(DGV_Display2.RowCount - ct).Cells(16).Value = ""

                                    Next
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        '-------- Table End-------------
                        StockItemName = ""
                        ' The per-voucher count and list are reset here, with StockItemName
                        ' cleared just above, so the next voucher starts from zero.
                        TotRowCnt = 0
                        Ary_TotRowCnt.Clear()
                    Next
                Catch ex As Exception
                    ' A failure outside the per-field catches, such as in loading the document,
                    ' stops the whole import and shows the message. Rows already in the grid are
                    ' not pasted.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            End If
            '['---2nd ICD -Get Parent and Primarysub Ledger Name]

            If Chk_Trans_Parent.Checked = True Or Chk_Trans_PriGrp.Checked = True Then
                ' Parents and primary groups are looked up only when at least one of the two
                ' options is on. Any failure in this block is ignored and leaves columns 15 and 16
                ' empty.
                Try
                    Dim vCn As New OdbcConnection
                    Dim vrs As New DataTable
                    Try
                        ' The DSN is chosen by the bitness of the process. A 4-byte pointer means
                        ' a 32-bit process and selects the 32-bit data source, and 8 bytes selects
                        ' the 64-bit one, because a process can load only a driver of its own
                        ' bitness.
                        If IntPtr.Size = 4 Then
                            vCn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            vCn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim sSql As String = ""
                    ' The three selected fields come back as columns 0, 1 and 2 of each DataRow:
                    ' ledger name, parent and primary group.
                    sSql = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    ' Open is outside the inner Try, so a failed connection goes straight to the
                    ' block's catch. The Finally closes the connection even when Fill throws.
                    vCn.Open()
                    Try
                        Dim vDa As New OdbcDataAdapter(sSql, vCn)
                        ' Fill reads every ledger row into vrs in one call.
                        vDa.Fill(vrs)
                    Finally
                        vCn.Close()
                    End Try

                    ' Every ledger is compared with every grid row, matching the lower-cased name
                    ' against column 1. Each match writes the parent to column 15 and the primary
                    ' group to column 16. If two ledgers differ only in case, the one that comes
                    ' later in the result wins.
                    For Each irbt As DataRow In vrs.Rows
                        For rcnt = 0 To DGV_Display2.RowCount - 1
                            If LCase(irbt(0)) = LCase(DGV_Display2.Rows(rcnt).Cells(1).Value) Then
                                DGV_Display2.Rows(rcnt).Cells(15).Value = irbt(1)
                                DGV_Display2.Rows(rcnt).Cells(16).Value = irbt(2)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            End If

            Try
                For r = 0 To DGV_Display2.Rows.Count - 1
                    ' Column 8 is cleaned: minus signs are removed first, then every character
                    ' other than a digit or a point is dropped. Example: "1,234.50" becomes
                    ' "1234.50". The loop walks the text as it was at the start, and each Replace
                    ' removes all copies of that character.
                    If DGV_Display2.Rows(r).Cells(8).Value IsNot Nothing Then
                        DGV_Display2.Rows(r).Cells(8).Value = DGV_Display2.Rows(r).Cells(8).Value.ToString.Replace("-", "")
                        Dim txt As String = DGV_Display2.Rows(r).Cells(8).Value
                        ' An empty string equals Nothing here, so empty cells are written back
                        ' unchanged.
                        If txt = Nothing Then
                        Else
                            For Each c As Char In txt
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Do nothing!
                                    Case Else
                                        txt = txt.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display2.Rows(r).Cells(8).Value = txt
                    End If

                    ' Column 9 gets the same digit-and-point filter, which also drops any stray
                    ' minus sign.
                    If DGV_Display2.Rows(r).Cells(9).Value IsNot Nothing Then
                        Dim txt As String = DGV_Display2.Rows(r).Cells(9).Value
                        If txt = Nothing Then
                        Else
                            For Each c As Char In txt
                                Select Case c
                                    Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                        ' Do nothing!
                                    Case Else
                                        txt = txt.Replace(c, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display2.Rows(r).Cells(9).Value = txt
                    End If
                Next
            Catch ex As Exception
            End Try

            DGV_Display2.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display2.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            If Rb_Details.Checked Then GFName = "SalesRegisterInventory_Details"
            GFName = "Inventory_Transaction"

            Try
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try
                ' The name in GFName, the first and second request fields and a fixed label are
                ' set, together with the active workbook name, sheet name and path read below,
                ' before TCAAT_AddTo_Table(1) is called.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld

                ' Each Excel property is read in its own Try. With no active workbook, a field
                ' keeps its earlier value and the remaining reads still run.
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

            ' Both branches add a sheet after the active one. Excel makes the new sheet active, so
            ' the rename through ActiveSheet applies to it. An empty grid gets only the sheet, and
            ' a note is written on it further down.
            If DGV_Display2.RowCount = 0 Then
                Dim objSht As Object
                objSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ShtName As String = Monthly_ShtName
                Try
                    ' ListOfSheetNames is given Monthly_ShtName, and its result becomes the suffix
                    ' after "Vch_". If the rename fails, the sheet keeps Excel's default name.
                    Dim SNO As String = ListOfSheetNames(ShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SNO
                Catch
                End Try
            Else


                Dim objSht As Object
                objSht = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ShtName As String = Monthly_ShtName
                Try
                    Dim SNO As String = ListOfSheetNames(ShtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SNO
                Catch
                End Try

                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                For gl = 0 To DGV_Display2.Columns.Count - 1
                    ' Header row: Excel cells are 1-based, so grid column gl goes to sheet column
                    ' gl + 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, gl + 1) = DGV_Display2.Columns(gl).HeaderText.ToString
                Next

                Dim ObjRng As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim missing As Object = System.Reflection.Missing.Value
                With ObjRng
                    ' Row 1, the header row, is made bold.
                    .Range("A1", missing).EntireRow.Font.Bold = True
                End With

                ' Make sure you are selecting from the very top of the DataGridView
                DGV_Display2.ClipboardCopyMode =
                DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' With header text excluded and every cell selected, GetClipboardContent gives
                ' tab-separated rows of the whole grid, and these are pasted below the header row
                ' written above.
                DGV_Display2.SelectAll()

                Dim dataObj As DataObject = DGV_Display2.GetClipboardContent()
                ' Only the Unicode text form is kept and placed on the system clipboard. This
                ' replaces whatever the user had there, and the clipboard is cleared after the
                ' paste.
                Dim str As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)

                With ObjRng
                    ' The paste target runs from A2 to the column letter that ConvertToLetter
                    ' gives for ColumnCount, on row RowCount + 1; the extra row is for the header.
                    ' Example: 17 columns and 50 rows give A2 to that letter on row 51.
                    .Range("A2:" & ConvertToLetter(DGV_Display2.ColumnCount) & DGV_Display2.RowCount + 1, missing).Select()
                    .Paste()
                End With

                Clipboard.Clear()
                releaseObject1(ObjRng)


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' Columns are autofitted here and again after the header row is restyled below.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Each used column is selected in turn. A column wider than 80 after autofit is
                ' capped at 80 and set to wrap its text.
                For i As Object = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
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
                    ' Column A (dates) and columns D to F (quantity, unit, rate) are
                    ' right-aligned. This overrides the left alignment set earlier for the used
                    ' range and for column A.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception
                End Try
            End If

            FreezeHeaderRow()

            Try
                '-----------------Select the table---------------------
                Globals.ThisAddIn.Application.ActiveSheet.cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim objalign As Object
                ' The order columns are found by header text rather than by position. Scanning
                ' columns 20 down to 1 right-aligns them wherever they sit.
                For co = 20 To 1 Step -1
                    objalign = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, co)
                    If objalign.value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(co).select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    End If
                    objalign = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, co)
                    If objalign.value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(co).select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    End If
                Next

            Catch ex As Exception
            End Try
            '['--------------------2nd ICD Delete Columns--------------------------------]
            '-----------------Select the table---------------------
            Try
                Globals.ThisAddIn.Application.ActiveSheet.cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim objalign As Object
                ' Scanning from right to left means a deleted column shifts only columns that were
                ' already checked, so no column is skipped. Each option that is off removes the
                ' column with its matching header.
                For co = 20 To 1 Step -1
                    If Chk_Trans_PriGrp.Checked = False Then
                        objalign = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, co)
                        If objalign.value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(co).select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                    If Chk_Trans_Parent.Checked = False Then
                        objalign = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, co)
                        If objalign.value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(co).select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                    ' With the order option off, both the OrderDate and the OrderNo columns are
                    ' removed.
                    If Chk_OrderNo.Checked = False Then
                        objalign = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, co)
                        If objalign.value = "OrderDate" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(co).select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        objalign = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, co)
                        If objalign.value = "OrderNo" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(co).select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                    End If
                    If Chk_Narration.Checked = False Then
                        objalign = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, co)
                        If objalign.value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(co).select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_PartyLedgerName.Checked = False Then
                        objalign = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, co)
                        If objalign.value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(co).select()
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If


                Next

            Catch ex As Exception
            End Try
            '['------------------------------------------------------------]

            Globals.ThisAddIn.Application.Cells(1, 1).select()
            EndProgressBar()
            Try
                ' The temporary file from the parsing fallback is deleted whether or not this run
                ' created it.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 adds filter buttons to the header row of the pasted table.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' Column and sheet renaming runs only after the deletions above, because those
                ' deletions match the grid's own header texts.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                If DGV_Display2.RowCount = 0 Then
                    ' An empty grid leaves only this note in A1 of the new sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception

            End Try

            Try
                ' EmpRow runs before the trendline step and again after it. TCAAT_TrendlineStatus
                ' is set before the modal Frm_Trendline dialog can open.
                EmpRow()
                TL_DeleteColumn()
                TL_BlankColumn()
                TCAAT_TrendlineStatus = "True"

                If Chk_Trendlines.Checked Then
                    Try

                        Dim sform As New Frm_Trendline
                        sform.ShowDialog()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            If Chk_Trendlines.Checked Then
            Else
                ' Del_EmpCol runs only when trendlines were not requested.
                Del_EmpCol()
            End If
            EmpRow()
            ' The grid is cleared before closing, so DGV_Display2 is empty for the next run. The
            ' form then closes itself.
            DGV_Display2.Rows.Clear()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Me.Close()
        Catch ex As Exception
            ' Any error that escapes the inner blocks ends here. The progress bar is stopped,
            ' alerts and screen updating are turned back on, and the message is shown.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            EndProgressBar()
        End Try
    End Sub
#End Region

End Class
