' Builds an Excel worksheet of voucher line entries, fetched as XML, for the voucher type held in
' GlobalVariable1.Inv_Validate_VchType. Inventory_Transaction puts a fixed collection request into
' shared fields and calls GlobalVariable1.Response_TallyRequest. It strips entity noise from the
' reply and turns each VOUCHER node into one or more rows of the DGV_Display2_ grid. The grid's
' amount cells are then reduced to plain numeric text, the run is logged through
' TCAAT_AddTo_Table, and the grid is pasted by clipboard into a new sheet that is formatted,
' filtered and renamed through shared helpers. Excel alerts and screen updating are off for the
' whole run, and each exit path, normal or error, turns them back on and ends the progress bar.
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ValidateTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills DGV_Display2_ from the reply and exports it. Cells 0 to 12 of each row are written, so
    ''' the grid needs at least 13 columns. Nothing here clears the grid first, so any rows already
    ''' in it are cleaned and exported along with the new ones.
    ''' </summary>
    Public Sub Inventory_Transaction()
        ' Both flags are restored before each Exit Sub and at the normal end. Any new early return
        ' must restore them as well, or Excel is left with alerts and screen redraw switched off.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            GlobalVariable1.STartProgressBar()
            Dim response As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' The request asks for the Voucher collection with the FETCH field list shown, and
                ' Chr(34) supplies the double quotes around each attribute value. Fields read
                ' later that are not named in FETCH, such as VOUCHERTYPENAME and VOUCHERNUMBER,
                ' simply stay Nothing if the reply lacks them.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "List of All Sales Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & "><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Try
                    ' A copy of the request goes to gReSecFld, which is later copied to
                    ' ALgReSecFld for the TCAAT_AddTo_Table log entry.
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception

                End Try
                response = Nothing
                ' No argument is passed to this call; the request text sits in the shared
                ' RequestXML assigned above, so keep that assignment before the call.
                response = GlobalVariable1.Response_TallyRequest()
                Try
                    GlobalVariable1.HttpReplace()
                Catch exp As Exception

                End Try
            Catch pex As Exception
                ' A failure while requesting ends the run here with an information message, before
                ' any sheet is added.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & pex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch exp As Exception
            End Try
            ' In Visual Basic a String compared with = Nothing is also true for an empty string. A
            ' null reply and an empty reply therefore both end the method quietly, with no sheet
            ' and no message.
            If response = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Try
                Dim input As String = response
                ' Removes encoded line breaks and quote entities before parsing. Multi-line
                ' narrations therefore arrive joined, for example "Line1&#13;&#10;Line2" becomes
                ' "Line1Line2".
                Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' The entity-free text replaces response, so both the in-memory parse and the
                ' fallback file path below see the cleaned reply.
                Dim output As String = rgx.Replace(input, "")
                response = output
            Catch exp As Exception

            End Try
            Dim xmlDoc As XmlDocument
            ' Any failure from here to the end of the voucher loop, including a failed fallback
            ' load, reaches the Catch below. That Catch shows a warning and exits without creating
            ' a sheet, and rows already added stay in the grid.
            Try
                xmlDoc = New XmlDocument()
                Try
                    ' The reply is parsed from memory first. If that throws, the same text is
                    ' handed to GetNewXMLFile and the document is loaded from the per-user
                    ' test_Db.XML path instead; that file is deleted again near the end of the
                    ' method.
                    xmlDoc.Load(New StringReader(response))
                Catch ex As Exception
                    GetNewXMLFile(response)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End Try
                ' The path is absolute, so only VOUCHER elements directly under
                ' ENVELOPE/BODY/DATA/COLLECTION are read; vouchers anywhere else in the reply are
                ' ignored.
                Dim ListOfAllVouchers As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                For Each VchNode As XmlNode In ListOfAllVouchers
                    ' These locals are declared inside the loop, so each voucher starts with every
                    ' field Nothing and no value carries over from the previous voucher.
                    Dim DateString As String = Nothing
                    Dim TransactionType As String = Nothing
                    Dim VchNumber As String = Nothing
                    Dim PartyName As String = Nothing
                    Dim Narration As String = Nothing
                    Dim Date_ As String = Nothing
                    Try
                        ' If VOUCHERTYPENAME is missing, SelectSingleNode returns Nothing and
                        ' reading InnerText throws before the filter runs. The outer Catch
                        ' swallows that error, so the voucher is kept with an empty type rather
                        ' than skipped.
                        TransactionType = VchNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' The filter is a case-sensitive substring test on the type name. With
                            ' "Sales" selected, any type whose name contains "Sales", such as a
                            ' hypothetical "Sales Return", passes. "All VchType" and any value not
                            ' listed here let every voucher through.
                            If GlobalVariable1.Inv_Validate_VchType = "All VchType" Then
                            ElseIf GlobalVariable1.Inv_Validate_VchType = "Sales" Then
                                If TransactionType.Contains("Sales") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Inv_Validate_VchType = "Purchase" Then
                                If TransactionType.Contains("Purchase") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Inv_Validate_VchType = "DebitNote" Then
                                If TransactionType.Contains("Debit Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Inv_Validate_VchType = "CreditNote" Then
                                If TransactionType.Contains("Credit Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Inv_Validate_VchType = "DeliveryNote" Then
                                If TransactionType.Contains("Delivery Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Inv_Validate_VchType = "ReceiptNote" Then
                                If TransactionType.Contains("Receipt Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Inv_Validate_VchType = "StockJournal" Then
                                If TransactionType.Contains("Stock Journal") Then
                                Else
                                    Continue For
                                End If
                            End If
                        Catch vex As Exception

                        End Try
                    Catch ex As Exception

                    End Try
                    ' Each field is read in its own Try, so a missing DATE, VOUCHERNUMBER,
                    ' PARTYNAME or NARRATION leaves only that one field Nothing and the rest are
                    ' still filled.
                    Try
                        DateString = VchNode.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        VchNumber = VchNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        PartyName = VchNode.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        Narration = VchNode.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        If DateString IsNot Nothing AndAlso DateString <> "" Then
                            ' DateString is read as eight characters: year at positions 0-3, month
                            ' at 4-5 and day at 6-7. Either way, Date_ ends up as the day, the
                            ' month name returned by getMonthName and the year, separated by
                            ' spaces. A non-empty string shorter than eight characters makes
                            ' Substring throw again inside the Catch, which ends the whole export
                            ' through the warning handler.
                            Date_ = CDate(DateString.Substring(6, 2) & "/" & DateString.Substring(4, 2) & "/" & DateString.Substring(0, 4))
                            Date_ = DateString.Substring(6, 2) & " " & getMonthName(DateString.Substring(4, 2)) & " " & DateString.Substring(0, 4)
                        End If
                    Catch datex As Exception
                        Date_ = DateString.Substring(6, 2) & " " & getMonthName(DateString.Substring(4, 2)) & " " & DateString.Substring(0, 4)
                    End Try
                    ' Entries from LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and the accounting
                    ' allocations under ALLINVENTORYENTRIES.LIST are placed in that order, one per
                    ' grid row.
                    Dim VoucherChilds As XmlNodeList = VchNode.SelectNodes("LEDGERENTRIES.LIST")
                    ' A voucher with no ledger, all-ledger or allocation entries gets no row at
                    ' all, because those loops sit inside this block.
                    If VoucherChilds.Count <> 0 OrElse VchNode.SelectNodes("ALLLEDGERENTRIES.LIST").Count <> 0 OrElse VchNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST").Count <> 0 Then
                        ' This first row carries the voucher header: date in cell 0, type in 6,
                        ' number in 7, party in 11 and narration in 12. Narration is written only
                        ' on this row, never on the extra rows added for later entries.
                        DGV_Display2_.Rows.Add()
                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(0).Value = Date_
                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(6).Value = TransactionType
                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(7).Value = VchNumber
                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(11).Value = PartyName
                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(12).Value = Narration

                        ' The counter i is shared by all three entry loops below and is never
                        ' reset between them. Only the voucher's very first entry, of whatever
                        ' kind, is written onto the header row, and every later entry adds a row.
                        ' For example, two ledger entries and one allocation give three rows.
                        Dim i As Integer = 0
                        For Each VchChildNode As XmlNode In VoucherChilds
                            If i = 0 Then
                                Dim Item As String = ""
                                Dim Amt As String = ""
                                Try
                                    ' If LEDGERNAME is missing, the exception skips the AMOUNT
                                    ' read as well, so both stay "". An empty Amt falls through to
                                    ' the else branch and writes "" into cell 9.
                                    Item = VchChildNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt = VchChildNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(1).Value = Item
                                ' The sign decides the column: amounts containing "-" go to cell 8
                                ' and all others to cell 9. For example "-1500.00" becomes
                                ' "1500.00" in cell 8, while "1500.00" goes to cell 9 as it
                                ' stands.
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim words() As String = Amt.Split("="c)
                                        ' When the amount holds "=", only the text after the first
                                        ' "=" is kept, and the "-₹ " prefix is removed from it.
                                        ' For example "x = -₹ 200" gives " 200". Any stray
                                        ' characters left here are stripped in the clean-up pass
                                        ' after the loop.
                                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    If Amt.Contains("=") Then
                                        Dim words() As String = Amt.Split("="c)
                                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = Amt
                                    End If
                                End If
                            Else
                                ' The added row repeats the date, type, number and party so that
                                ' each line can be read and filtered on its own; cell 12 stays
                                ' empty here.
                                DGV_Display2_.Rows.Add()
                                DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(0).Value = Date_
                                DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(6).Value = TransactionType
                                DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(7).Value = VchNumber
                                DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(11).Value = PartyName
                                Dim Item As String = ""
                                Dim Amt As String = ""
                                Try
                                    Item = VchChildNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt = VchChildNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(1).Value = Item
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim words() As String = Amt.Split("="c)
                                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    If Amt.Contains("=") Then
                                        Dim words() As String = Amt.Split("="c)
                                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = Amt
                                    End If
                                End If
                            End If
                            i = i + 1
                        Next

                        ' An error while reading all-ledger entries skips only the remaining
                        ' entries of that list; the allocation loop below still runs for the same
                        ' voucher.
                        Try
                            Dim crVchChildNodes As XmlNodeList = VchNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            ' These entries get exactly the same name and amount handling as the
                            ' ledger entries above, and they keep advancing the shared counter i.
                            For Each VchChildNode As XmlNode In crVchChildNodes
                                If i = 0 Then
                                    Dim Item As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        Item = VchChildNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = VchChildNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(1).Value = Item
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim words() As String = Amt.Split("="c)
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim words() As String = Amt.Split("="c)
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = Amt
                                        End If
                                    End If
                                Else
                                    DGV_Display2_.Rows.Add()
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(0).Value = Date_
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(6).Value = TransactionType
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(7).Value = VchNumber
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(11).Value = PartyName
                                    Dim Item As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        Item = VchChildNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = VchChildNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(1).Value = Item
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim words() As String = Amt.Split("="c)
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim words() As String = Amt.Split("="c)
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = Amt
                                        End If
                                    End If
                                End If
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Allocations are walked one by one, and allocation number j (counting
                            ' from 1) is paired with the inventory entry at index j-1 to supply
                            ' the stock item, quantity and rate.
                            Dim allinventchildnodes As XmlNodeList = VchNode.SelectNodes("ALLINVENTORYENTRIES.LIST")
                            Dim allocChildnodes As XmlNodeList = VchNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            Dim j As Integer = 0
                            Dim Item As String = ""
                            Dim Qty As String = ""
                            Dim UQty As String = ""
                            Dim Rate As String = ""
                            Dim Uom As String = ""
                            For Each VchallocChildNode As XmlNode In allocChildnodes
                                j = j + 1
                                ' Because of the Exit For below, this loop body runs at most once,
                                ' for index j-1. If there are fewer inventory entries than
                                ' allocations, the body does not run at all and Item, Qty, Rate
                                ' and Uom keep the previous allocation's values.
                                For m As Integer = j - 1 To allinventchildnodes.Count - 1
                                    Item = ""
                                    Qty = ""
                                    Rate = ""
                                    Uom = ""

                                    Try
                                        ' A missing STOCKITEMNAME stops the Qty and Rate reads as
                                        ' well, so all three stay "" for this pairing.
                                        Item = allinventchildnodes(m).SelectSingleNode("STOCKITEMNAME").InnerText
                                        Qty = allinventchildnodes(m).SelectSingleNode("ACTUALQTY").InnerText
                                        Rate = allinventchildnodes(m).SelectSingleNode("RATE").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' Quantity and rate keep only the first number, with its
                                        ' decimal part, while the unit is the quantity text with
                                        ' every number removed. For example, "12.5 Nos" gives
                                        ' quantity "12.5" and unit " Nos", and rate "150.00/Nos"
                                        ' gives "150.00".
                                        UQty = System.Text.RegularExpressions.Regex.Match(Qty, "\d+(?:\.\d+)?").Value.ToString()
                                        Uom = System.Text.RegularExpressions.Regex.Replace(Qty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                        Rate = System.Text.RegularExpressions.Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString()
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Any unit text containing "Box" is reduced to exactly
                                        ' "Box", which also drops the leading space left behind by
                                        ' the number removal. Other units keep that space, for
                                        ' example " Nos".
                                        If Uom.Contains("Box") Then
                                            Uom = "Box"
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Exit For
                                Next
                                ' The counter i is still 0 here only when the voucher had no
                                ' ledger or all-ledger entries. In that case the first allocation
                                ' is written onto the header row instead of a new row.
                                If i = 0 Then
                                    Dim Item2 As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        Item2 = VchallocChildNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = VchallocChildNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' The allocation's ledger name goes into both cell 1 and cell
                                    ' 10, and the paired stock item name goes into cell 2.
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(1).Value = Item2
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(10).Value = Item2
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(2).Value = Item
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(3).Value = UQty
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(3).Value = Uom
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(3).Value = Rate
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim words() As String = Amt.Split("="c)
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim words() As String = Amt.Split("="c)
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = Amt
                                        End If
                                    End If
                                Else
                                    ' Allocation rows after the first one carry quantity in cell
                                    ' 3, unit in cell 4 and rate in cell 5, next to the ledger
                                    ' name and amount.
                                    DGV_Display2_.Rows.Add()
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(0).Value = Date_
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(6).Value = TransactionType
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(7).Value = VchNumber
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(11).Value = PartyName
                                    Dim Item2 As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        Item2 = VchallocChildNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = VchallocChildNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(1).Value = Item2
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(10).Value = Item2
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(2).Value = Item
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(3).Value = UQty
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(4).Value = Uom
                                    DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(5).Value = Rate
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim words() As String = Amt.Split("="c)
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = words(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(8).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim words() As String = Amt.Split("="c)
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = words(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display2_.Rows(DGV_Display2_.RowCount - 1).Cells(9).Value = Amt
                                        End If
                                    End If
                                End If
                                ' The counter advances here too, so each further allocation of
                                ' this voucher adds its own row.
                                i = i + 1
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' This clean-up pass runs over every grid row, including rows that were in the
                ' grid before this run.
                For i As Integer = 0 To DGV_Display2_.Rows.Count - 1
                    If DGV_Display2_.Rows(i).Cells(8).Value IsNot Nothing Then
                        ' Any minus sign left in cell 8 is dropped first; the character filter
                        ' below would remove it anyway, together with every other character that
                        ' is not a digit or a point.
                        DGV_Display2_.Rows(i).Cells(8).Value = DGV_Display2_.Rows(i).Cells(8).Value.ToString().Replace("-", "")
                        Dim valueToCheck As String = DGV_Display2_.Rows(i).Cells(8).Value
                        If valueToCheck <> Nothing Then
                            ' For Each walks the string as it was when the loop began, while
                            ' Replace removes every occurrence of a rejected character from the
                            ' working copy. For example "₹ 1,500.00" ends as "1500.00".
                            For Each c As Char In valueToCheck
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        valueToCheck = valueToCheck.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display2_.Rows(i).Cells(8).Value = valueToCheck
                    End If

                    ' Cell 9 gets the same character filter, so commas, currency signs and spaces
                    ' are removed there too.
                    If DGV_Display2_.Rows(i).Cells(9).Value IsNot Nothing Then
                        Dim valueToCheck As String = DGV_Display2_.Rows(i).Cells(9).Value
                        If valueToCheck <> Nothing Then
                            For Each c As Char In valueToCheck
                                Select Case c
                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        valueToCheck = valueToCheck.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display2_.Rows(i).Cells(9).Value = valueToCheck
                    End If
                Next
            Catch ex As Exception
            End Try

            ' Only the grid's display alignment changes here; the sheet itself is aligned
            ' separately further below.
            DGV_Display2_.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display2_.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Try
                Try
                    GlobalVariable1.GetCompanyName()
                Catch exo As Exception
                End Try
                ' GFName is read here, before the branch below assigns it for the selected voucher
                ' type. The log entry therefore receives whatever value GFName held when this
                ' method started.
                GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                GlobalVariable1.TCAAT_AddTo_Table(1)
            Catch ex As Exception

            End Try
            If DGV_Display2_.RowCount = 0 Then
                ' Worksheets.Add with only its After argument set inserts the new sheet after the
                ' active one and makes it the active sheet. That empty sheet later receives the
                ' "No Records Found" text from the row-2 check.
                Dim sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtname As String = "Tally_VchNo_Dup"
                Try
                    Dim str As String = GlobalVariable1.ListOfSheetNames(shtname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = str
                Catch
                End Try
            Else
                Dim newWorksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                ' An Inv_Validate_VchType value not listed here leaves GFName unchanged.
                If GlobalVariable1.Inv_Validate_VchType = "All VchType" Then
                    GlobalVariable1.GFName = "Inv_AllTrans"
                ElseIf GlobalVariable1.Inv_Validate_VchType = "Sales" Then
                    GlobalVariable1.GFName = "Inv_Sales"
                ElseIf GlobalVariable1.Inv_Validate_VchType = "Purchase" Then
                    GlobalVariable1.GFName = "Inv_Purchase"
                ElseIf GlobalVariable1.Inv_Validate_VchType = "DebitNote" Then
                    GlobalVariable1.GFName = "Inv_DebitNote"
                ElseIf GlobalVariable1.Inv_Validate_VchType = "CreditNote" Then
                    GlobalVariable1.GFName = "Inv_CreditNote"
                ElseIf GlobalVariable1.Inv_Validate_VchType = "DeliveryNote" Then
                    GlobalVariable1.GFName = "Inv_DelNote"
                ElseIf GlobalVariable1.Inv_Validate_VchType = "ReceiptNote" Then
                    GlobalVariable1.GFName = "Inv_RecNote"
                ElseIf GlobalVariable1.Inv_Validate_VchType = "StockJournal" Then
                    GlobalVariable1.GFName = "Inv_Stkjournal"
                End If
                Dim shtname2 As String = "Tally_VchNo_Dup"
                Try
                    ' The helper's returned name is used for the sheet and also stored in
                    ' Validate_ShtName, which is set only on this non-empty path.
                    Dim str As String = GlobalVariable1.ListOfSheetNames(shtname2)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = str
                    GlobalVariable1.Validate_ShtName = str
                Catch
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch dex As Exception
                End Try

                For i As Integer = 0 To DGV_Display2_.Columns.Count - 1
                    ' Excel cells are 1-based, so grid column i becomes sheet column i + 1 in the
                    ' header row.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display2_.Columns(i).HeaderText.ToString()
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The grid is copied without header text, so the paste into row 2 sits
                    ' directly under the headers written above. For a grid of 40 rows the target
                    ' range ends on row 41. The user's clipboard is overwritten by this copy and
                    ' then emptied.
                    DGV_Display2_.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display2_.SelectAll()
                    Dim Copydata As String = TryCast(DGV_Display2_.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(Copydata, TextDataFormat.UnicodeText)
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display2_.ColumnCount) & DGV_Display2_.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With

                ' Later lines fetch ActiveSheet again instead of going through xlWorkSheet.
                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' These sheet-wide alignments are applied first. The header-row centering and the
                ' right alignment of columns A, D, E and F below override them, so keep this
                ' order.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes fixes the split just above it, which
                ' keeps the header row in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Any column that autofit made wider than 80 is capped at 80 and its text is
                ' wrapped instead.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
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
                    ' Column A holds the date text, and D, E and F hold quantity, unit and rate
                    ' from grid cells 3, 4 and 5; all four are right-aligned.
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

            Globals.ThisAddIn.Application.Cells(1, 1).select()
            GlobalVariable1.EndProgressBar()

            Try
                ' The per-user XML file is deleted whether or not the fallback load used it, and a
                ' failed delete is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End If
            Catch exp As Exception
            End Try

            Try
                ' AutoFilter called on the selected A1 cell applies the filter to the region
                ' around it, starting from the header row.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                ' When the first five cells of row 2 are all empty, the sheet is treated as having
                ' no data. This covers both the empty-grid branch and a grid whose rows had no
                ' values in those columns.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' The range A1:XFD1048576 spans every cell of the sheet, so all content is
                    ' cleared before the single message is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form closes before the Excel flags are restored on the next lines.
            Me.Close()

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch pex As Exception
            ' This handler catches anything thrown outside the inner handlers, including the sheet
            ' and formatting steps. It restores both Excel flags, ends the progress bar and
            ' reports the message.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(pex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try
    End Sub
End Class
