' Pulls vouchers from Tally with an XML export request and flattens each voucher into rows of the
' DGV_Display grid. It can add each ledger's parent and primary group through Tally ODBC, then
' writes the grid to a new Excel worksheet. InventoryTransaction does this in one pass: build and
' send the request, clean and parse the reply, fill the grid voucher by voucher, reduce amounts to
' plain numbers, paste, format, and remove columns whose checkbox is cleared. Grid column indexes
' are the contract shared by the filling code, the amount cleanup and the sheet formatting, so
' moving a column means changing all three. It also uses state held elsewhere on the form:
' RequestXML, gReSecFld, StockItemName, TotRowCnt, Ary_TotRowCnt and GFName.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits Form

    ''' <summary>
    ''' Runs with Excel alerts and screen updating switched off. Each XML field read sits in its own
    ''' Try, so a missing node leaves that value empty instead of stopping the export. Only a failed
    ''' Tally request, a failed parse or grid fill, or an error in the outer block shows a message.
    ''' </summary>
    Private Sub InventoryTransaction()
        ' Alerts and screen updating are turned off before any sheet is added, renamed or deleted,
        ' so those steps neither prompt nor redraw; the outer Catch turns both back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so equal start and end dates pass; a reversed
            ' range stops here before any request is built or sent.
            If CDate(Dtp_StartDate.Value.Date) > CDate(Dtp_EndDate.Value.Date) Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            STartProgressBar()
            Dim ResponseXMLinStringFormat As String = Nothing
            ' RequestXML is cleared first, so text from an earlier run cannot be sent when neither
            ' source option is checked.
            RequestXML = Nothing
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' Gateway mode sends the collection request with no SVFROMDATE or SVTODATE, so
                    ' the request itself imposes no date range. Chr(34) supplies the double quotes
                    ' around each TDL attribute value.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "List of All Sales Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & "><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Custom mode inserts the picker dates as day/month/year without zero padding.
                    ' For example, 5 April 2023 is sent as 5/4/2023, and the same layout is used
                    ' for both bounds.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "List of All Sales Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & "><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Try
                    ' The request text is kept in gReSecFld, which is copied to ALgReSecFld
                    ' further down when the activity log entry is written.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                ResponseXMLinStringFormat = Nothing
                ' Response_TallyRequest returns the raw reply as a string. An exception from it
                ' goes to the Catch below, which ends the progress bar, restores screen updating,
                ' reports a Tally connection error and leaves.
                ResponseXMLinStringFormat = Response_TallyRequest()
                Try
                    ' Every question mark in the reply is removed, including any inside voucher
                    ' text. If the reply is Nothing, calling Replace on it throws, and the empty
                    ' Catch leaves the Nothing check further down to end the run.
                    ResponseXMLinStringFormat = ResponseXMLinStringFormat.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace is called here and again just after this block; failures are
                    ' ignored in both places.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' VB string equality treats Nothing and "" as equal, so both a missing reply and an
            ' empty one end the run here, and no sheet is created.
            If ResponseXMLinStringFormat = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim str As String = ResponseXMLinStringFormat
                ' Encoded CR/LF pairs and &quot; entities are dropped, so multi-line narrations
                ' end up on one line and quotes vanish. This works on the raw string, so it
                ' affects every element, not only narration.
                Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Replace the matching characters with an empty string.
                Dim outputString As String = rgx.Replace(str, String.Empty)
                ResponseXMLinStringFormat = outputString
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow in a document, so it
                ' is turned into a space before parsing.
                ResponseXMLinStringFormat = ResponseXMLinStringFormat.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                ' If parsing from the string fails, a second attempt is made through a file. If
                ' that also fails, the Catch at the end of this block ends the progress bar, shows
                ' the message, restores screen updating and exits.
                Dim VchXmlDoc As New XmlDocument
                Try
                    VchXmlDoc.Load(New StringReader(ResponseXMLinStringFormat))
                Catch ex As Exception
                    ' GetNewXMLFile receives the response text, and the document is then loaded
                    ' from test_Db.XML under pfFolderPath. The same file is deleted near the end
                    ' of the run.
                    GetNewXMLFile(ResponseXMLinStringFormat)
                    VchXmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' The absolute path collects every VOUCHER under the collection. A reply without
                ' vouchers gives an empty list, so no rows are added and the sheet later shows "No
                ' Records Found".
                Dim VchNodeList As XmlNodeList = VchXmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                For Each VchXmlDocNode As XmlNode In VchNodeList
                    ' All per-voucher values are declared inside the loop as Nothing, so a tag
                    ' missing from one voucher shows as an empty cell rather than a value carried
                    ' over from the previous voucher.
                    Dim Vch_Date As String = Nothing
                    Dim Vch_Type As String = Nothing
                    Dim Vch_Num As String = Nothing
                    Dim Vch_PartyName As String = Nothing
                    Dim Vch_Narration As String = Nothing
                    Dim Vch_OrderNo As String = Nothing
                    Dim Vch_Order_Date As String = Nothing
                    Dim Vch_FDate As String = Nothing
                    Dim Vch_FOdDate As String = Nothing
                    ' SelectSingleNode returns Nothing for a missing child, and reading InnerText
                    ' on Nothing throws; the empty Catch leaves the field as Nothing. The same
                    ' pattern guards every field read below.
                    Try
                        Vch_Type = VchXmlDocNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' Payroll and Attendance vouchers add no rows. The jump still passes
                        ' through the GetOut block and the per-voucher reset that follows it.
                        If Vch_Type = "Payroll" Or Vch_Type = "Attendance" Then
                            GoTo GetOut
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        Vch_Date = VchXmlDocNode.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Vch_Num = VchXmlDocNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Vch_PartyName = VchXmlDocNode.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Vch_Narration = VchXmlDocNode.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Vch_OrderNo = VchXmlDocNode.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Vch_Order_Date = VchXmlDocNode.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' Tally dates are read as yyyyMMdd: characters 0-3 are the year, 4-5 the
                        ' month and 6-7 the day. For "20230415", CDate is given "15/04/2023", and
                        ' its result is then replaced by "15 " & getMonthName("04") & " 2023". If
                        ' CDate throws, the Catch builds the same text, so the output does not
                        ' depend on CDate succeeding. A value shorter than eight characters makes
                        ' the Catch's Substring throw as well, and that reaches the outer handler.
                        If Vch_Order_Date IsNot Nothing And Vch_Order_Date <> "" Then
                            Vch_FOdDate = CDate(Vch_Order_Date.Substring(6, 2) & "/" & Vch_Order_Date.Substring(4, 2) & "/" & Vch_Order_Date.Substring(0, 4))
                            Vch_FOdDate = Vch_Order_Date.Substring(6, 2) & " " & getMonthName(Vch_Order_Date.Substring(4, 2)) & " " & Vch_Order_Date.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        Vch_FOdDate = Vch_Order_Date.Substring(6, 2) & " " & getMonthName(Vch_Order_Date.Substring(4, 2)) & " " & Vch_Order_Date.Substring(0, 4)
                    End Try
                    Try
                        ' The voucher date uses the same yyyyMMdd layout and the same two paths as
                        ' the order date above, giving for example "01 " & getMonthName("04") & "
                        ' 2023" for "20230401".
                        If Vch_Date IsNot Nothing And Vch_Date <> "" Then
                            Vch_FDate = CDate(Vch_Date.Substring(6, 2) & "/" & Vch_Date.Substring(4, 2) & "/" & Vch_Date.Substring(0, 4))
                            Vch_FDate = Vch_Date.Substring(6, 2) & " " & getMonthName(Vch_Date.Substring(4, 2)) & " " & Vch_Date.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        Vch_FDate = Vch_Date.Substring(6, 2) & " " & getMonthName(Vch_Date.Substring(4, 2)) & " " & Vch_Date.Substring(0, 4)
                    End Try
                    ' The ledger entry list is taken before the voucher's first row is added; each
                    ' entry later fills or adds exactly one grid row.
                    Dim AddNodeList As XmlNodeList = VchXmlDocNode.SelectNodes("LEDGERENTRIES.LIST")
                    ' Each voucher starts with one new row for its header fields. TotRowCnt counts
                    ' the rows added for this voucher, and Ary_TotRowCnt stores 1, 2, 3 and so on,
                    ' so GetOut can find those rows as RowCount minus each stored value.
                    DGV_Display.Rows.Add()
                    TotRowCnt = TotRowCnt + 1
                    Ary_TotRowCnt.Add(TotRowCnt)
                    ' Every write goes to the last grid row, the one just added. Header fields go
                    ' to column 0 date, 6 type, 7 number, 11 party, 12 narration, 13 order number
                    ' and 14 order date.
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Vch_FDate
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vch_Type
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Vch_Num
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = Vch_PartyName
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = Vch_Narration
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Vch_OrderNo
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = Vch_FOdDate
                    ' rowCout is shared by this loop and the two that follow. The very first entry
                    ' from any of the three lists fills the voucher's opening row, and every later
                    ' entry, from whichever list, adds a row of its own.
                    Dim rowCout As Integer = 0
                    For Each AddXmlDocNode As XmlNode In AddNodeList
                        If rowCout = 0 Then
                            Dim Amt_LedgerName As String = ""
                            Dim Val As String = ""
                            ' Ledger name and amount share one Try, so a missing LEDGERNAME also
                            ' leaves the amount empty and nothing goes into columns 8 or 9.
                            Try
                                Amt_LedgerName = AddXmlDocNode.SelectSingleNode("LEDGERNAME").InnerText
                                Val = AddXmlDocNode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Amt_LedgerName
                            ' Amounts containing a minus sign go to column 8; all others go to
                            ' column 9. When an "=" is present, only the text after it is kept: "
                            ' = -₹ 800.00" becomes " 800.00" once "-₹ " is removed. "-1500.00"
                            ' with no "=" becomes "1500.00". Any spaces or symbols left over are
                            ' removed later by the digit filter.
                            If Val.Contains("-") = True Then
                                If Val.Contains("=") = True Then
                                    Dim strArr() As String = Val.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = strArr(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Val.Replace("-", "")
                                End If

                            Else
                                ' Positive values drop " ₹ " from the part after "=". For example,
                                ' "100 = ₹ 800" splits into "100 " and " ₹ 800", and column 9
                                ' receives "800".
                                If Val.Contains("=") = True Then
                                    Dim strArr() As String = Val.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = strArr(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Val
                                End If
                            End If

                        Else
                            ' Each later ledger entry gets its own row with the voucher's date,
                            ' type, number, party and order details copied in. Narration in column
                            ' 12 stays on the voucher's first row only.
                            DGV_Display.Rows.Add()
                            TotRowCnt = TotRowCnt + 1
                            Ary_TotRowCnt.Add(TotRowCnt)
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Vch_FDate
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vch_Type
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Vch_Num
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = Vch_PartyName
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Vch_OrderNo
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = Vch_FOdDate
                            Dim Amt_LedgerName As String = ""
                            Dim Val As String = ""
                            Try
                                Amt_LedgerName = AddXmlDocNode.SelectSingleNode("LEDGERNAME").InnerText
                                Val = AddXmlDocNode.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Amt_LedgerName
                            If Val.Contains("-") = True Then
                                If Val.Contains("=") = True Then
                                    Dim strArr() As String = Val.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = strArr(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Val.Replace("-", "")
                                End If
                            Else
                                If Val.Contains("=") = True Then
                                    Dim strArr() As String = Val.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = strArr(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Val
                                End If
                            End If
                        End If
                        ' The counter keeps growing across the next two lists, so an
                        ' ALLLEDGERENTRIES entry met after any ledger entry always adds a new row.
                        rowCout = rowCout + 1
                    Next
                    Try
                        ' ALLLEDGERENTRIES.LIST entries are handled like ledger entries but also
                        ' carry inventory details. Item, quantity, unit and rate go to columns 2
                        ' to 5, and the ledger name is repeated in column 10.
                        Dim AddNodeList1 As XmlNodeList = VchXmlDocNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each AddXmlDocNode As XmlNode In AddNodeList1
                            If rowCout = 0 Then
                                Dim Locl_Led_Nme As String = ""
                                Dim Val As String = ""
                                Dim Stock_Item_Nme As String = ""
                                Dim Quantity As String = "" : Dim Qty_Value As String = ""
                                Dim Rate As String = "" : Dim Qty_Unit As String = ""
                                Try
                                    Locl_Led_Nme = AddXmlDocNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Val = AddXmlDocNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Locl_Led_Nme
                                If Val.Contains("-") = True Then
                                    If Val.Contains("=") = True Then
                                        Dim strArr() As String = Val.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = strArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Val.Replace("-", "")
                                    End If
                                Else
                                    If Val.Contains("=") = True Then
                                        Dim strArr() As String = Val.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = strArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Val
                                    End If
                                End If

                                ' Item name, quantity and rate come from the first
                                ' INVENTORYALLOCATIONS.LIST child. StockItemName is set only when
                                ' all three reads succeed, and GetOut uses it to decide whether
                                ' this voucher's rows keep their contents.
                                Try
                                    Stock_Item_Nme = AddXmlDocNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    Quantity = AddXmlDocNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    Rate = AddXmlDocNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    StockItemName = Stock_Item_Nme
                                Catch ex As Exception
                                End Try

                                Try
                                    ' Only the first number is kept, with its decimal part, so a
                                    ' quantity of " 10 Box" gives "10" and a rate of "250.00/Box"
                                    ' gives "250.00". The unit is the quantity text with every
                                    ' number removed, " 10 Box" giving "  Box".
                                    Qty_Value = Regex.Match(Quantity, "\d+(?:\.\d+)?").Value.ToString
                                    Qty_Unit = Regex.Replace(Quantity, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception
                                End Try

                                Try
                                    ' Any unit text containing "Box" collapses to "Box", which
                                    ' also drops the spaces left where the number was removed: "
                                    ' Box" becomes "Box". Other units keep those spaces, so " 10
                                    ' Nos" gives "  Nos".
                                    If Qty_Unit.Contains("Box") Then
                                        Qty_Unit = "Box"
                                    End If
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = Locl_Led_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Stock_Item_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Qty_Value
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Qty_Unit
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Rate
                            Else
                                ' A later entry gets a fresh row with the voucher's header fields
                                ' except narration, and that row is counted into Ary_TotRowCnt
                                ' like the others so GetOut can reach it.
                                DGV_Display.Rows.Add()
                                TotRowCnt = TotRowCnt + 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Vch_FDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vch_Type
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Vch_Num
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = Vch_PartyName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Vch_OrderNo
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = Vch_FOdDate
                                Dim Locl_Led_Nme As String = ""
                                Dim Val As String = ""
                                Dim Stock_Item_Nme As String = ""
                                Dim Quantity As String = "" : Dim Qty_Value As String = ""
                                Dim Rate As String = "" : Dim Qty_Unit As String = ""
                                Try
                                    Locl_Led_Nme = AddXmlDocNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Val = AddXmlDocNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Locl_Led_Nme
                                If Val.Contains("-") = True Then
                                    If Val.Contains("=") = True Then
                                        Dim strArr() As String = Val.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = strArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Val.Replace("-", "")
                                    End If
                                Else
                                    If Val.Contains("=") = True Then
                                        Dim strArr() As String = Val.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = strArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Val
                                    End If
                                End If

                                Try
                                    Stock_Item_Nme = AddXmlDocNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    Quantity = AddXmlDocNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    Rate = AddXmlDocNode.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    StockItemName = Stock_Item_Nme
                                Catch ex As Exception
                                End Try

                                Try
                                    Qty_Value = Regex.Match(Quantity, "\d+(?:\.\d+)?").Value.ToString
                                    Qty_Unit = Regex.Replace(Quantity, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception
                                End Try

                                Try
                                    If Qty_Unit.Contains("Box") Then
                                        Qty_Unit = "Box"
                                    End If
                                Catch ex As Exception

                                End Try

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = Locl_Led_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Stock_Item_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Qty_Value
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Qty_Unit
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Rate
                            End If
                            rowCout = rowCout + 1
                        Next
                    Catch ex As Exception

                    End Try

                    Try
                        ' Inventory entries are paired with accounting allocations by position.
                        ' The n-th ACCOUNTINGALLOCATIONS.LIST found under any
                        ' ALLINVENTORYENTRIES.LIST is matched with the n-th inventory entry, so
                        ' with one allocation per entry, allocation 2 takes its item details from
                        ' entry 2.
                        Dim InvEntryNodeList As XmlNodeList = VchXmlDocNode.SelectNodes("ALLINVENTORYENTRIES.LIST")
                        Dim AddNodeList1 As XmlNodeList = VchXmlDocNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        Dim iNo As Integer = 0
                        ' Item fields are declared outside the allocation loop, so their values
                        ' carry from one allocation to the next unless the inner loop overwrites
                        ' them.
                        Dim Stock_Item_Nme As String = ""
                        Dim Quantity As String = "" : Dim Qty_Value As String = ""
                        Dim Rate As String = "" : Dim Qty_Unit As String = ""
                        For Each AddXmlDocNode As XmlNode In AddNodeList1
                            ' iNo is the 1-based position of the current allocation and selects
                            ' the inventory entry at index iNo - 1.
                            iNo = iNo + 1
                            ' The loop starts at index iNo - 1 and exits after one pass, so it
                            ' reads only that one entry. When allocations outnumber entries, the
                            ' range is empty, nothing is read, and the previous entry's item,
                            ' quantity, unit and rate are written again.
                            For cnt As Integer = iNo - 1 To InvEntryNodeList.Count - 1
                                Stock_Item_Nme = ""
                                Quantity = ""
                                Rate = ""
                                Qty_Unit = ""
                                Try
                                    Stock_Item_Nme = InvEntryNodeList(cnt).SelectSingleNode("STOCKITEMNAME").InnerText
                                    Quantity = InvEntryNodeList(cnt).SelectSingleNode("ACTUALQTY").InnerText
                                    Rate = InvEntryNodeList(cnt).SelectSingleNode("RATE").InnerText
                                    StockItemName = Stock_Item_Nme
                                Catch ex As Exception

                                End Try
                                Try
                                    ' Quantity and rate are reduced with the same patterns as the
                                    ' ledger-entry path: a quantity of "5 Box" gives "5" and a
                                    ' unit of " Box", and the unit is then cut to "Box" below.
                                    Qty_Value = Regex.Match(Quantity, "\d+(?:\.\d+)?").Value.ToString
                                    Qty_Unit = Regex.Replace(Quantity, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString
                                Catch ex As Exception

                                End Try

                                Try
                                    If Qty_Unit.Contains("Box") Then
                                        Qty_Unit = "Box"
                                    End If
                                Catch ex As Exception

                                End Try

                                Exit For
                            Next
                            ' On this path the ledger name and amount come from the allocation,
                            ' while item, quantity, unit and rate come from the paired inventory
                            ' entry.
                            If rowCout = 0 Then
                                Dim Loc_led_Nme As String = ""
                                Dim Val As String = ""
                                Try
                                    Loc_led_Nme = AddXmlDocNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Val = AddXmlDocNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Loc_led_Nme
                                ' The ledger name goes to both column 1 and column 10. The ODBC
                                ' lookup later matches on column 1 only.
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = Loc_led_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Stock_Item_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Qty_Value
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Qty_Unit
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Rate
                                If Val.Contains("-") = True Then
                                    If Val.Contains("=") = True Then
                                        Dim strArr() As String = Val.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = strArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Val.Replace("-", "")
                                    End If
                                Else
                                    If Val.Contains("=") = True Then
                                        Dim strArr() As String = Val.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = strArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Val
                                    End If
                                End If

                            Else
                                DGV_Display.Rows.Add()
                                TotRowCnt = TotRowCnt + 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Vch_FDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vch_Type
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Vch_Num
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = Vch_PartyName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = Vch_OrderNo
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = Vch_FOdDate
                                Dim Loc_led_Nme As String = ""
                                Dim Val As String = ""
                                Try
                                    Loc_led_Nme = AddXmlDocNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Val = AddXmlDocNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Loc_led_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = Loc_led_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Stock_Item_Nme
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Qty_Value
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Qty_Unit
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Rate
                                If Val.Contains("-") = True Then
                                    If Val.Contains("=") = True Then
                                        Dim strArr() As String = Val.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = strArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = Val.Replace("-", "")
                                    End If
                                Else
                                    If Val.Contains("=") = True Then
                                        Dim strArr() As String = Val.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = strArr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = Val
                                    End If
                                End If

                            End If
                            ' The shared counter is advanced here too, so every allocation after
                            ' the first fills a new row.
                            rowCout = rowCout + 1
                        Next
                    Catch ex As Exception

                    End Try
' Every voucher reaches GetOut, including the skipped Payroll and Attendance ones.
GetOut:
                    Try
                        ' With the inventory option checked, a voucher that set no StockItemName
                        ' has all 17 cells of each of its rows blanked. Ary_TotRowCnt holds 1 to
                        ' n, so RowCount - 1 down to RowCount - n are exactly this voucher's rows.
                        ' With 40 rows and n = 3, rows 39, 38 and 37 are cleared. The blanked rows
                        ' stay in the grid and are pasted as empty lines.
                        If Chk_InventoryTransactions.Checked = True Then
                            If StockItemName = "" Then
                                For trnCnt As Integer = 0 To Ary_TotRowCnt.Count - 1
                                    Dim Vlu As Object = Ary_TotRowCnt(trnCnt)
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(0).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(1).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(2).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(3).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(4).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(5).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(6).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(7).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(8).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(9).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(10).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(11).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(12).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(13).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(14).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(15).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - Vlu).Cells(16).Value = ""
                                Next
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                    ' Per-voucher state is reset here, so the next voucher starts with no stock
                    ' item and counts its own rows from one.
                    StockItemName = ""
                    TotRowCnt = 0
                    Ary_TotRowCnt.Clear()
                Next

            Catch ex As Exception
                ' Errors while parsing or filling the grid end the run after the message; rows
                ' already added stay in the grid and no sheet is written.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' Parent and primary group are looked up only when one of the two options is checked.
            ' Any ODBC failure is caught silently, leaving columns 15 and 16 empty.
            If Chk_Trans_Parent.Checked = True Or Chk_Trans_PriGrp.Checked = True Then
                Try
                    Dim oConnection As New OdbcConnection
                    Dim dtTable As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and that
                        ' choice selects between the two Tally ODBC DSNs on port 9000.
                        If IntPtr.Size = 4 Then
                            oConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            oConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim sSQL As String
                    sSQL = ""
                    ' The selected fields come back in the order name, parent, primary group, and
                    ' the matching loop reads them as dtrow(0), dtrow(1) and dtrow(2).
                    sSQL = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    oConnection.Open()
                    Try
                        Dim oDataAdapter As OdbcDataAdapter
                        oDataAdapter = New OdbcDataAdapter(sSQL, oConnection)
                        ' The Finally block closes the connection whether or not Fill succeeds.
                        ' Matching then works on the filled DataTable without an open connection.
                        oDataAdapter.Fill(dtTable)
                    Finally
                        oConnection.Close()
                    End Try
                    ' Each ledger name is compared with column 1 of every grid row, ignoring case,
                    ' so the work grows with ledgers times rows. A ledger that appears on several
                    ' rows fills all of them.
                    For Each dtrow As DataRow In dtTable.Rows
                        For GrdRowCnt As Integer = 0 To DGV_Display.RowCount - 1
                            If LCase(dtrow(0)) = LCase(DGV_Display.Rows(GrdRowCnt).Cells(1).Value) Then
                                DGV_Display.Rows(GrdRowCnt).Cells(15).Value = dtrow(1)
                                DGV_Display.Rows(GrdRowCnt).Cells(16).Value = dtrow(2)
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            End If
            ' Amount cells are reduced to digits and dots so Excel can read them as numbers: "
            ' 800.00" becomes "800.00" and "1,500.00" becomes "1500.00". For Each walks the string
            ' captured when the loop starts, so reassigning num inside the loop does not disturb
            ' the iteration.
            Try
                For RowCnt As Integer = 0 To Me.DGV_Display.Rows.Count - 1
                    If DGV_Display.Rows(RowCnt).Cells(8).Value IsNot Nothing Then
                        ' The minus sign is removed here first; the character filter below would
                        ' also remove it.
                        DGV_Display.Rows(RowCnt).Cells(8).Value = DGV_Display.Rows(RowCnt).Cells(8).Value.ToString().Replace("-", "")
                        Dim num As String = DGV_Display.Rows(RowCnt).Cells(8).Value
                        If num IsNot Nothing Then
                            For Each c In num
                                Select Case c
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        num = num.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(RowCnt).Cells(8).Value = num
                    End If
                    If DGV_Display.Rows(RowCnt).Cells(9).Value IsNot Nothing Then
                        Dim num As String = DGV_Display.Rows(RowCnt).Cells(9).Value
                        If num IsNot Nothing Then
                            For Each c In num
                                Select Case c
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                    Case Else
                                        num = num.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(RowCnt).Cells(9).Value = num
                    End If
                Next
            Catch ex As Exception
            End Try

            ' Amount columns 8 and 9 are right-aligned in the grid before the grid is copied to
            ' the sheet.
            DGV_Display.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' The next assignment runs whether or not Rb_Details is checked, so GFName is
            ' "Inventory_Transaction" from here on. It names the activity log entry and drives the
            ' first sheet-name lookup.
            If Rb_Details.Checked = True Then GFName = "SalesRegisterInventory_Details"
            GFName = "Inventory_Transaction"

            Try
                ' The activity log entry is built from GFName, gReFirstFld, the request XML saved
                ' in gReSecFld, the active workbook name, sheet name and full path, and the fixed
                ' tag "Inventory-Transactions". TCAAT_AddTo_Table(1) is called only after all of
                ' these are set. A failed Excel read leaves the earlier value of that field in
                ' place.
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try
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
                Exit Try
            End Try

            ' RowCount = Nothing compares against 0, the default Integer. An empty grid still gets
            ' a new worksheet with a name, and that sheet later receives "No Records Found".
            If DGV_Display.RowCount = Nothing Then
                ' Worksheets.Add with only the After argument places the new sheet right after the
                ' active sheet and makes it active, so every later ActiveSheet call works on it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtObject As String = GFName
                Try
                    ' ListOfSheetNames supplies the text after "Vch_". If the lookup or the rename
                    ' fails, the sheet keeps Excel's default name until the rename near the end.
                    Dim shtName As String = ListOfSheetNames(shtObject)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & shtName
                Catch
                End Try

            Else
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtObject As String = GFName
                Try
                    Dim shtName As String = ListOfSheetNames(shtObject)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & shtName
                Catch
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                ' Row 1 receives the grid header texts, and the data is pasted from row 2 down,
                ' which lines up with the header-text searches further on.
                For J As Integer = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, J + 1) = DGV_Display.Columns(J).HeaderText.ToString
                Next

                Dim rngSheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = Missing.Value
                Dim rngExcelSheet1 As Object = rngSheet1

                rngExcelSheet1.Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is copied as Unicode tab-separated text without headers, then pasted
                ' into the range from A2 down to row RowCount + 1. With 50 rows, the range ends on
                ' row 51 in the column given by ConvertToLetter(ColumnCount). The user's clipboard
                ' contents are replaced and then cleared.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim allText As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(allText, TextDataFormat.UnicodeText)
                rngExcelSheet1.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                rngExcelSheet1.Paste()
                Clipboard.Clear()
                rngExcelSheet1 = Nothing
                releaseObject1(rngSheet1)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes so that the header row above it stays fixed
                ' while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' After autofit sizes each used column to its content, any column wider than 80 is
                ' cut back to 80 and set to wrap its text.
                For ClnCnt As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ClnCnt + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ClnCnt + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ClnCnt + 1).select()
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

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Try
                    ' Column A (dates) and columns D to F (quantity, unit and rate from grid
                    ' columns 3 to 5) are right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select 'select entire column
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception
                End Try

            End If

            FreezeHeaderRow()

            Dim rowObject As Object
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim rCount As Integer = 20
                ' OrderDate and OrderNo are found by their header text across columns 20 down to
                ' 1, so the alignment follows them wherever they sit.
                For rCount = 20 To 1 Step -1
                    rowObject = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rCount)
                    If rowObject.Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(rCount).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                    rowObject = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rCount)
                    If rowObject.Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(rCount).Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    End If
                Next
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim rCount As Integer = 20
                ' Columns are removed from right to left, so a deletion never shifts a column that
                ' has not been checked yet. Each check reads row 1 again, because a deletion at
                ' this index pulls the next column into it.
                For rCount = 20 To 1 Step -1
                    ' Each cleared option removes its columns: PrimaryGroup, Parent, OrderDate
                    ' with OrderNo, Narration and PartyName. Parent and PrimaryGroup were filled
                    ' only when their options were on, so otherwise these columns would be empty
                    ' anyway.
                    If Chk_Trans_PriGrp.Checked = False Then
                        rowObject = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rCount)
                        If rowObject.Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(rCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Trans_Parent.Checked = False Then

                        rowObject = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rCount)
                        If rowObject.Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(rCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Chk_OrderNo.Checked = False Then
                        rowObject = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rCount)
                        If rowObject.Value = "OrderDate" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(rCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        rowObject = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rCount)
                        If rowObject.Value = "OrderNo" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(rCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Narration.Checked = False Then
                        rowObject = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rCount)
                        If rowObject.Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(rCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_PartyLedgerName.Checked = False Then
                        rowObject = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, rCount)
                        If rowObject.Value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(rCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select()

            Try
                ' The temporary file used by the parse fallback is removed at the end, whether or
                ' not this run created it.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                ' AutoFilter from A1 applies to the block of data around the header row.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Try
                ' The sheet made for an empty grid gets its placeholder text here, and its columns
                ' are autofitted to show it.
                If DGV_Display.RowCount = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception
            End Try
            Try
                ' EmpRow and TL_DeleteColumn run before the trendline option is read, and
                ' TCAAT_TrendlineStatus is set to "True" on every run. Frm_Trendline is shown
                ' modally, so this method waits until it closes.
                EmpRow()
                TL_DeleteColumn()
                TCAAT_TrendlineStatus = "True"
                If Chk_Trendlines.Checked = True Then

                    Try
                        Dim Frm As New Frm_Trendline
                        Frm.ShowDialog()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try

            ' Del_EmpCol runs only when trendlines are off; otherwise nothing happens here.
            If Chk_Trendlines.Checked = True Then
            Else
                Del_EmpCol()
            End If

            Try
                ' The sheet is renamed again according to the options. The inventory-transactions
                ' checkbox takes precedence over the vouchers radio, and when neither is set the
                ' earlier name stays.
                If Chk_InventoryTransactions.Checked = True Then
                    Dim shtName As String = ListOfSheetNames("Inventory_Transactions")
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & shtName
                ElseIf Rb_InventoryVouchers.Checked = True Then
                    Dim shtName As String = ListOfSheetNames("Inventory_Vouchers")
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & shtName
                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' The outer handler turns alerts and screen updating back on before showing the
            ' message.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
        ' EndProgressBar also runs here, both after normal completion and after the outer handler.
        EndProgressBar()

    End Sub

End Class
