' Requests the vouchers posted to the ledger chosen on the form between two dates, through
' Response_TallyRequest, and turns each voucher into grid rows and then into a new Excel
' worksheet. Inventory_Transaction first builds an XML collection request in RequestXML. It then
' parses the reply with XmlDocument and fills DGV_Display1 with one row for each ledger line,
' ledger allocation or inventory allocation of a voucher. Next it copies the grid through the
' clipboard into a new sheet, formats it, deletes columns with certain headers and records the run
' through TCAAT_AddTo_Table. When Chk_InvTrans is cleared, the sheet is filtered on the ledger,
' its visible rows move to a new sheet, and the first sheet is deleted. When it is checked, the
' column headed DebitValue is removed and the credit header is renamed; getMonthName supplies the
' short month names used in the date cells.
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Excel.XlCategoryType
Imports Microsoft.Office.Interop.Excel.XlBuiltInDialog
Imports Microsoft.Office.Core.MsoAutoShapeType

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The whole export runs on the UI thread in one call and shares state with the rest of the
    ''' form through fields. These fields include SelectedLedgerName, RequestXML, TotRowCnt,
    ''' Ary_TotRowCnt, StockItemName, GFName and Inv_DeletedShtName. Most steps sit in their own Try
    ''' blocks, so a failure in formatting or logging does not stop the steps after it.
    ''' </summary>
    Private Sub Inventory_Transaction()

        ' Both are switched off so the many Select calls below do not redraw the screen, and so
        ' the sheet deletion near the end runs without Excel's confirmation prompt.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim ALL_Ledger_Lines As String
        Try
            ' Each early Exit Sub below calls EndProgressBar before leaving, so the bar does not
            ' stay on screen after a failed fetch or parse.
            StartProgressBar()

            ALL_Ledger_Lines = Nothing
            ' RequestXML is a form-level field. Response_TallyRequest takes no argument, so this
            ' field must be filled before that call.
            RequestXML = Nothing

            Try
                ' Rows from an earlier run are removed first, because every later step counts or
                ' pastes all rows in the grid, and the per-voucher code always writes to the last
                ' row.
                DGV_Display1.Rows.Clear()
            Catch ex As Exception
            End Try

            Ledger = SelectedLedgerName

            Try

                ' The request asks for an export of a collection of type VOUCHERS:LEDGER, limited
                ' by CHILDOF to the selected ledger and by the two dates. Dates are written
                ' day/month/year without zero padding, so 5 April 2023 becomes "5/4/2023".
                ' SecurityElement.Escape turns &, <, >, quotes and apostrophes in the ledger name
                ' into entities before the name is wrapped in literal double quotes. FETCH lists
                ' the voucher fields asked for.
                RequestXML = "<ENVELOPE>" &
                "<HEADER>" &
                "<VERSION>1</VERSION>" &
                "<TALLYREQUEST>Export</TALLYREQUEST>" &
                "<TYPE>Collection</TYPE>" &
                                    "<ID>List of All Sales Vouchers</ID>" &
                         "</HEADER>" &
               "<BODY>" &
               "<DESC>" &
               "<STATICVARIABLES>" &
               "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
               "<SVFROMDATE TYPE=""Date"">" & Ext_StrDate.Value.Day & "/" & Ext_StrDate.Value.Month & "/" & Ext_StrDate.Value.Year & "</SVFROMDATE>" &
               "<SVTODATE TYPE=""Date"">" & Ext_EndDate.Value.Day & "/" & Ext_EndDate.Value.Month & "/" & Ext_EndDate.Value.Year & "</SVTODATE>" &
               "</STATICVARIABLES>" &
               "<TDL>" &
               "<TDLMESSAGE>" &
                                   "<COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" &
           "<TYPE>VOUCHERS:LEDGER</TYPE>" &
           "<CHILDOF>""" & System.Security.SecurityElement.Escape(Ledger) & """</CHILDOF>" &
           "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,INVOICEORDERLIST.LIST,BASICPURCHASEORDERNO</FETCH>" &
           "</COLLECTION>" &
    "</TDLMESSAGE>" &
                "</TDL>" &
                   "</DESC>" &
                  "</BODY>" &
"</ENVELOPE>"

                ALL_Ledger_Lines = Nothing
                ' The reply must be XML whose vouchers sit at
                ' ENVELOPE/BODY/DATA/COLLECTION/VOUCHER; that is the only path the parser below
                ' reads.
                ALL_Ledger_Lines = Response_TallyRequest()

                Try
                    ' Every "?" is removed from the whole reply, including any that occur inside
                    ' ledger names or narrations. If the reply is Nothing, Replace throws, the
                    ' catch swallows it, and the value stays Nothing for the check further down.
                    ALL_Ledger_Lines = ALL_Ledger_Lines.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    ' HttpReplace is called here and again after this block; any exception it
                    ' raises is discarded in both places.
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Reached only when building the request or calling Response_TallyRequest throws.
                ' The exception text is shown and the method ends before any grid row or sheet is
                ' made.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' VB compares a String to Nothing as if it were "", so an empty reply also ends the
            ' run here, with no sheet created.
            If ALL_Ledger_Lines = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try

                Dim input1 As String = ALL_Ledger_Lines
                ' Removes line-break character references and &quot; before parsing. Multi-line
                ' narrations are joined without a separator and quote marks vanish from every
                ' value.
                Dim myRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result1 As String = myRegex.Replace(input1, "")
                ALL_Ledger_Lines = result1
            Catch ex As Exception
            End Try

            Try
                ' Character 5 is a control character that XML 1.0 does not allow in text. Turning
                ' each one into a space before Load stops the parser from rejecting the whole
                ' reply.
                ALL_Ledger_Lines = ALL_Ledger_Lines.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New Xml.XmlDocument

                Try
                    ' The first attempt parses the text in memory.
                    xmlDoc.Load(New System.IO.StringReader(ALL_Ledger_Lines))
                Catch ex As Exception
                    ' If parsing the string fails, the same text is handed to GetNewXMLFile, and
                    ' the document is then read from test_Db.XML under pfFolderPath. That file is
                    ' deleted near the end of this method. If this second Load also throws, the
                    ' outer catch shows the message and ends the run.
                    GetNewXMLFile(ALL_Ledger_Lines)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The XPath is absolute, so it is evaluated from the document root whatever node
                ' it is called on. VOUCHER elements at any other depth are not read.
                Dim xNodeList As Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' For each voucher, the code reads its header fields once, adds at least one grid
                ' row, and then adds one more row for each further entry across the three entry
                ' lists below. The locals are declared inside the loop, so each voucher starts
                ' with all of them Nothing.
                For Each xNode As Xml.XmlNode In xNodeList
                    Dim strDate As String = Nothing
                    Dim strVoucherTypeName As String = Nothing
                    Dim strVoucherNumber As String = Nothing
                    Dim strPartyname As String = Nothing
                    Dim strNarration As String = Nothing
                    Dim strDate1 As String = Nothing
                    Dim strPuchOrderNo As String = Nothing
                    Dim strOrderDate As String = Nothing
                    Dim strDate2 As String = Nothing

                    Try
                        ' Each field is read in its own Try. SelectSingleNode returns Nothing for
                        ' a missing element, and reading InnerText on it throws, which leaves just
                        ' that field Nothing while the other fields still load.
                        strVoucherTypeName = xNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ' Payroll and Attendance vouchers add no row; GoTo Skip goes straight to
                        ' the per-voucher reset. A voucher with no VOUCHERTYPENAME has a Nothing
                        ' type, matches neither name, and is kept.
                        If strVoucherTypeName = "Payroll" Or strVoucherTypeName = "Attendance" Then GoTo Skip
                    Catch ex As Exception
                    End Try

                    Try
                        strDate = xNode.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        strVoucherNumber = xNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        strPartyname = xNode.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        strNarration = xNode.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' Only the first INVOICEORDERLIST.LIST of the voucher supplies the order
                        ' number and the order date.
                        strPuchOrderNo = xNode.SelectSingleNode("INVOICEORDERLIST.LIST/BASICPURCHASEORDERNO").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        strOrderDate = xNode.SelectSingleNode("INVOICEORDERLIST.LIST/BASICORDERDATE").InnerText
                    Catch ex As Exception
                    End Try

                    ' BASICORDERDATE and DATE arrive as yyyyMMdd, e.g. "20230405" becomes "05 " &
                    ' getMonthName("04") & " 2023". A missing element leaves the result Nothing,
                    ' because VB compares Nothing equal to "", and an empty order date does too.
                    ' Otherwise an element shorter than eight characters, an empty DATE included,
                    ' throws again inside the catch and ends the whole voucher loop at the outer
                    ' handler.
                    Try
                        If Not strOrderDate Is Nothing AndAlso strOrderDate <> "" Then
                            ' The CDate result is overwritten on the next line. The text written
                            ' is the same whether CDate succeeds or throws into the catch, so the
                            ' machine's date order never changes what lands in the grid.
                            strDate2 = CDate(strOrderDate.Substring(6, 2) & "/" & strOrderDate.Substring(4, 2) & "/" & strOrderDate.Substring(0, 4))

                            strDate2 = strOrderDate.Substring(6, 2) & " " & getMonthName(strOrderDate.Substring(4, 2)) & " " & strOrderDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        strDate2 = strOrderDate.Substring(6, 2) & " " & getMonthName(strOrderDate.Substring(4, 2)) & " " & strOrderDate.Substring(0, 4)
                    End Try

                    Try

                        If Not strDate Is Nothing AndAlso strDate <> "" Then
                            ' The voucher date goes through the same two-step conversion. strDate1
                            ' is then copied into column 0 of every row this voucher adds.
                            strDate1 = CDate(strDate.Substring(6, 2) & "/" & strDate.Substring(4, 2) & "/" & strDate.Substring(0, 4))

                            strDate1 = strDate.Substring(6, 2) & " " & getMonthName(strDate.Substring(4, 2)) & " " & strDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        strDate1 = strDate.Substring(6, 2) & " " & getMonthName(strDate.Substring(4, 2)) & " " & strDate.Substring(0, 4)
                    End Try

                    ' Only the direct LEDGERENTRIES.LIST children of the voucher are read here;
                    ' nested lists are handled by the two loops further down.
                    Dim xNodeSubList As Xml.XmlNodeList = xNode.SelectNodes("LEDGERENTRIES.LIST")

                    ' The first row is added before any entry is read, so a voucher with no
                    ' entries in any list still gives one row that holds only its header fields.
                    ' TotRowCnt counts the rows added for the current voucher, and Ary_TotRowCnt
                    ' collects each count; both are cleared at Skip.
                    DGV_Display1.Rows.Add()
                    TotRowCnt = TotRowCnt + 1
                    Ary_TotRowCnt.Add(TotRowCnt)
                    ' The column layout is the same for every row. Column 0 holds the date, 1 the
                    ' ledger, 6 the voucher type, 7 the number, 11 the party, 12 the narration, 13
                    ' the order number and 14 the order date. Entries fill 8 or 9 with the amount
                    ' and, for inventory lines, 2 to 5 and 10.
                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = strDate1
                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = strVoucherTypeName
                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = strVoucherNumber

                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = strPartyname

                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = strNarration
                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(13).Value = strPuchOrderNo
                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(14).Value = strDate2
                    ' flag counts the entries already written for this voucher, and the three
                    ' entry loops share it. Only the very first entry, from whichever list
                    ' supplies one first, fills the row added above. Each later entry adds its own
                    ' row, which repeats the header fields but leaves the narration in column 12
                    ' empty.
                    Dim flag As Integer = 0
                    For Each xNodeSub As Xml.XmlNode In xNodeSubList
                        If flag = 0 Then
                            Dim strledgerName As String = ""
                            Dim strAMount As String = ""

                            Try
                                ' If LEDGERNAME is missing, the throw skips the AMOUNT read as
                                ' well, and both values stay "". If only AMOUNT is missing, the
                                ' name is kept and the amount is "".
                                strledgerName = xNodeSub.SelectSingleNode("LEDGERNAME").InnerText
                                strAMount = xNodeSub.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = strledgerName

                            ' The sign picks the column. An amount containing "-" goes to cell 8
                            ' with the sign removed, and any other amount goes to cell 9. So
                            ' "-1500.00" gives cell 8 = "1500.00", "1500.00" gives cell 9 =
                            ' "1500.00", and an empty amount puts "" into cell 9.
                            If strAMount.Contains("-") Then
                                If strAMount.Contains("=") Then
                                    ' When the amount contains "=", only the part after the first
                                    ' "=" is kept, and any later parts are dropped. For example,
                                    ' "... = -₹ 1500.00" leaves " 1500.00" once "-₹ " is taken
                                    ' out. Characters that are not digits or dots and remain here
                                    ' are removed by the pass after the voucher loop.
                                    Dim strQty() As String = strAMount.Split("=")
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strQty(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strAMount.Replace("-", "")
                                End If

                            Else
                                If strAMount.Contains("=") Then
                                    Dim strQty() As String = strAMount.Split("=")
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strQty(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strAMount
                                End If
                            End If

                        Else

                            ' A later ledger line gets a fresh row. The row copies date, type,
                            ' number, party, order number and order date, but not the narration.
                            DGV_Display1.Rows.Add()
                            TotRowCnt = TotRowCnt + 1
                            Ary_TotRowCnt.Add(TotRowCnt)
                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = strDate1
                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = strVoucherTypeName
                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = strVoucherNumber
                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = strPartyname
                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(13).Value = strPuchOrderNo
                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(14).Value = strDate2

                            Dim strledgerName As String = ""
                            Dim strAMount As String = ""

                            Try
                                strledgerName = xNodeSub.SelectSingleNode("LEDGERNAME").InnerText
                                strAMount = xNodeSub.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try

                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = strledgerName

                            If strAMount.Contains("-") Then
                                If strAMount.Contains("=") Then
                                    Dim strQty() As String = strAMount.Split("=")
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strQty(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strAMount.Replace("-", "")
                                End If

                            Else
                                If strAMount.Contains("=") Then
                                    Dim strQty() As String = strAMount.Split("=")
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strQty(1).Replace(" ₹ ", "")
                                Else
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strAMount
                                End If
                            End If

                        End If
                        flag = flag + 1
                    Next

                    Try

                        ' ALLLEDGERENTRIES.LIST entries get the same name and amount handling as
                        ' the ledger lines above. They also carry the stock item, quantity and
                        ' rate of their inventory allocation. The whole loop sits in one Try, so a
                        ' failure inside it ends this list for the voucher without affecting the
                        ' next list.
                        Dim xNodeSubList1 As Xml.XmlNodeList = xNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each xNodeSub1 As Xml.XmlNode In xNodeSubList1

                            If flag = 0 Then

                                Dim strledgerName As String = ""
                                Dim strAMount As String = ""
                                Dim Stockitem As String = ""
                                Dim ActQty As String = ""
                                Dim InvActQty1 As String = ""
                                Dim Rate As String = ""
                                Dim InvUnit1 As String = ""

                                Try
                                    strledgerName = xNodeSub1.SelectSingleNode("LEDGERNAME").InnerText
                                    strAMount = xNodeSub1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = strledgerName

                                If strAMount.Contains("-") Then
                                    If strAMount.Contains("=") Then
                                        Dim strQty() As String = strAMount.Split("=")
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strQty(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strAMount.Replace("-", "")
                                    End If

                                Else
                                    If strAMount.Contains("=") Then
                                        Dim strQty() As String = strAMount.Split("=")
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strQty(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strAMount
                                    End If
                                End If

                                Try
                                    ' Only the first INVENTORYALLOCATIONS.LIST of the entry is
                                    ' read. If any of the three elements is missing, the catch
                                    ' blanks cells 8 and 9 of this row, so the ledger line shows
                                    ' no amount. In that case StockItemName is not set by this
                                    ' entry.
                                    Stockitem = xNodeSub1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    ActQty = xNodeSub1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    Rate = xNodeSub1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText
                                    StockItemName = Stockitem
                                Catch ex As Exception
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = ""
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = ""
                                    strAMount = ""
                                End Try

                                Try
                                    ' Quantity keeps only the first number, with its decimal part.
                                    ' The unit is whatever remains after every number is removed, so
                                    ' "12.50 Nos" gives "12.50" and " Nos" with its leading space.
                                    ' Rate also keeps its first number, so "450.00/Nos" gives
                                    ' "450.00". Empty input gives empty strings.
                                    InvActQty1 = Regex.Match(ActQty, "\d+(?:\.\d+)?").Value.ToString()
                                    InvUnit1 = Regex.Replace(ActQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString()
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Any unit text containing "Box" (case-sensitive) becomes
                                    ' exactly "Box", so " Boxes" gives "Box". Every other unit
                                    ' keeps the leading space left by the regex above.
                                    If InvUnit1.Contains("Box") Then
                                        InvUnit1 = "Box"
                                    End If
                                Catch
                                End Try
                                ' For inventory rows the ledger name is written a second time into
                                ' cell 10. Cells 2 to 5 take the stock item, quantity, unit and
                                ' rate.
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = strledgerName
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = Stockitem
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = InvActQty1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = InvUnit1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = Rate

                            Else
                                ' A later allocation entry adds its own row with the repeated
                                ' header fields, then goes through the same name, amount and
                                ' inventory steps as the first-entry branch.
                                DGV_Display1.Rows.Add()
                                TotRowCnt = TotRowCnt + 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = strDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = strVoucherTypeName
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = strVoucherNumber
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = strPartyname
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(13).Value = strPuchOrderNo
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(14).Value = strDate2

                                Dim strledgerName As String = ""
                                Dim strAMount As String = ""
                                Dim Stockitem As String = ""
                                Dim ActQty As String = ""
                                Dim InvActQty1 As String = ""
                                Dim Rate As String = ""
                                Dim InvUnit1 As String = ""

                                Try
                                    strledgerName = xNodeSub1.SelectSingleNode("LEDGERNAME").InnerText
                                    strAMount = xNodeSub1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = strledgerName

                                If strAMount.Contains("-") Then
                                    If strAMount.Contains("=") Then
                                        Dim strQty() As String = strAMount.Split("=")
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strQty(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strAMount.Replace("-", "")
                                    End If

                                Else
                                    If strAMount.Contains("=") Then
                                        Dim strQty() As String = strAMount.Split("=")
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strQty(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strAMount
                                    End If
                                End If

                                Try
                                    Stockitem = xNodeSub1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/STOCKITEMNAME").InnerText
                                    ActQty = xNodeSub1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/ACTUALQTY").InnerText
                                    Rate = xNodeSub1.SelectSingleNode("INVENTORYALLOCATIONS.LIST/RATE").InnerText

                                    StockItemName = Stockitem
                                Catch ex As Exception
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = ""
                                    DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = ""
                                    strAMount = ""
                                End Try

                                ' Same number and unit split as the first-entry branch, so "12.50
                                ' Nos" gives quantity "12.50" and unit " Nos".
                                Try
                                    InvActQty1 = Regex.Match(ActQty, "\d+(?:\.\d+)?").Value.ToString()
                                    InvUnit1 = Regex.Replace(ActQty, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Rate = Regex.Match(Rate, "\d+(?:\.\d+)?").Value.ToString()
                                Catch ex As Exception

                                End Try

                                Try
                                    If InvUnit1.Contains("Box") Then
                                        InvUnit1 = "Box"
                                    End If
                                Catch
                                End Try

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = strledgerName
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = Stockitem
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = InvActQty1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = InvUnit1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = Rate

                            End If

                            flag = flag + 1
                        Next
                    Catch ex As Exception
                    End Try


                    Try

                        Dim xNodeSubList3 As Xml.XmlNodeList = xNode.SelectNodes("ALLINVENTORYENTRIES.LIST")
                        ' The allocation list is flat across every inventory entry of the voucher,
                        ' in document order. Each accounting allocation writes one row, and an
                        ' inventory entry with no ACCOUNTINGALLOCATIONS.LIST adds no row at all.
                        Dim xNodeSubList2 As Xml.XmlNodeList = xNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        Dim cnt As Integer = 0

                        Dim Stockitem1 As String = ""
                        Dim ActQty1 As String = ""
                        Dim InvActQty11 As String = ""
                        Dim Rate1 As String = ""
                        Dim InvUnit11 As String = ""

                        For Each xNodeSub2 As Xml.XmlNode In xNodeSubList2
                            cnt = cnt + 1


                            ' Pairs each accounting allocation with the inventory entry that
                            ' contains it. Entries that are not its parent are passed over, and
                            ' the Exit For stops after the match.
                            For ivCnt As Integer = 0 To xNodeSubList3.Count - 1
                                If xNodeSubList3(ivCnt) IsNot xNodeSub2.ParentNode Then Continue For
                                ' The stock fields are cleared before reading, so a field missing
                                ' from this inventory entry does not carry over from the previous
                                ' one. InvActQty11 is not cleared here, but the Match below on an
                                ' empty ActQty1 gives "" anyway.
                                Stockitem1 = ""
                                ActQty1 = ""
                                Rate1 = ""
                                InvUnit11 = ""

                                Try
                                    ' If STOCKITEMNAME is present but ACTUALQTY or RATE is
                                    ' missing, the name is kept and the others stay "".
                                    ' StockItemName is set only when all three elements are read.
                                    Stockitem1 = xNodeSubList3(ivCnt).SelectSingleNode("STOCKITEMNAME").InnerText
                                    ActQty1 = xNodeSubList3(ivCnt).SelectSingleNode("ACTUALQTY").InnerText
                                    Rate1 = xNodeSubList3(ivCnt).SelectSingleNode("RATE").InnerText
                                    StockItemName = Stockitem1
                                Catch ex As Exception
                                End Try


                                Try
                                    InvActQty11 = Regex.Match(ActQty1, "\d+(?:\.\d+)?").Value.ToString()
                                    InvUnit11 = Regex.Replace(ActQty1, "(?:[0-9]+\.?[0-9]*|\.[0-9]+)", "")
                                    Rate1 = Regex.Match(Rate1, "\d+(?:\.\d+)?").Value.ToString()
                                Catch ex As Exception

                                End Try

                                Try
                                    If InvUnit11.Contains("Box") Then
                                        InvUnit11 = "Box"
                                    End If
                                Catch
                                End Try
                                Exit For
                            Next

                            ' The first entry of the voucher fills the row added at the start. The
                            ' allocation's ledger name goes into both cell 1 and cell 10, next to
                            ' the stock details of its parent inventory entry.
                            If flag = 0 Then

                                Dim strledgerName1 As String = ""
                                Dim strAMount1 As String = ""

                                Try
                                    strledgerName1 = xNodeSub2.SelectSingleNode("LEDGERNAME").InnerText
                                    strAMount1 = xNodeSub2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = strledgerName1

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = strledgerName1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = Stockitem1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = InvActQty11
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = InvUnit11
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = Rate1


                                If strAMount1.Contains("-") Then
                                    If strAMount1.Contains("=") Then
                                        Dim strQty() As String = strAMount1.Split("=")
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strQty(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strAMount1.Replace("-", "")
                                    End If

                                Else
                                    If strAMount1.Contains("=") Then
                                        Dim strQty() As String = strAMount1.Split("=")
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strQty(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strAMount1
                                    End If
                                End If

                            Else
                                ' A later allocation adds a new row. Each allocation under the
                                ' same inventory entry repeats that entry's stock item, quantity,
                                ' unit and rate.
                                DGV_Display1.Rows.Add()
                                TotRowCnt = TotRowCnt + 1
                                Ary_TotRowCnt.Add(TotRowCnt)
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = strDate1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = strVoucherTypeName
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = strVoucherNumber
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = strPartyname
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(13).Value = strPuchOrderNo
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(14).Value = strDate2

                                Dim strledgerName1 As String = ""
                                Dim strAMount1 As String = ""

                                Try
                                    strledgerName1 = xNodeSub2.SelectSingleNode("LEDGERNAME").InnerText
                                    strAMount1 = xNodeSub2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = strledgerName1

                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = strledgerName1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = Stockitem1
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = InvActQty11
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = InvUnit11
                                DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = Rate1


                                If strAMount1.Contains("-") Then
                                    If strAMount1.Contains("=") Then
                                        Dim strQty() As String = strAMount1.Split("=")
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strQty(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = strAMount1.Replace("-", "")
                                    End If

                                Else
                                    If strAMount1.Contains("=") Then
                                        Dim strQty() As String = strAMount1.Split("=")
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strQty(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = strAMount1
                                    End If
                                End If

                            End If
                            flag = flag + 1

                        Next

                    Catch ex As Exception
                    End Try

                    Try
                        ' StockItemName is reset to "" at Skip, and it is set only when some entry
                        ' of this voucher supplied a stock name, quantity and rate together. VB
                        ' treats "" as equal to Nothing, so a voucher without such an entry has
                        ' cells 8 and 9 of its last row blanked. Earlier rows of that voucher keep
                        ' their amounts.
                        If StockItemName = Nothing Then
                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = ""
                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = ""
                        End If
                    Catch ex As Exception
                    End Try

Skip:
                    ' This reset runs for every voucher, including those that jump here from the
                    ' Payroll and Attendance check, so no stock name or row count leaks into the
                    ' next voucher.
                    StockItemName = ""
                    TotRowCnt = 0
                    Ary_TotRowCnt.Clear()

                Next

            Catch ex As Exception
                ' Any exception not caught inside the loop ends the run here. Examples are date
                ' text shorter than eight characters, or a failed load of the fallback file. Rows
                ' already added stay in the grid, but no sheet is written.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Amount cells are reduced to digits and dots only, so " 1,500.00" and "₹
                ' 1,500.00" both become "1500.00". Cells left as Nothing are skipped, "" passes
                ' through unchanged, and the results stay strings.
                For rr As Integer = 0 To DGV_Display1.Rows.Count - 1

                    If DGV_Display1.Rows(rr).Cells(8).Value Is Nothing Then
                    Else

                        DGV_Display1.Rows(rr).Cells(8).Value = DGV_Display1.Rows(rr).Cells(8).Value.ToString.Replace("-", "")

                        Dim strnumeric As String = DGV_Display1.Rows(rr).Cells(8).Value
                        If strnumeric = Nothing Then
                        Else
                            ' For Each walks the string as it was when the loop began, while
                            ' strnumeric is rebuilt. Each Replace removes every copy of a
                            ' character, so a later repeat of that character finds nothing left to
                            ' remove.
                            For Each crStr As Char In strnumeric

                                If crStr = "." OrElse crStr = "0" OrElse crStr = "1" OrElse crStr = "2" OrElse crStr = "3" OrElse crStr = "4" OrElse crStr = "5" OrElse crStr = "6" OrElse crStr = "7" OrElse crStr = "8" OrElse crStr = "9" Then
                                Else
                                    strnumeric = strnumeric.Replace(crStr, String.Empty)
                                End If
                            Next
                        End If

                        DGV_Display1.Rows(rr).Cells(8).Value = strnumeric
                    End If


                    ' The credit column is cleaned the same way. No separate "-" step is needed
                    ' here, because the character test below drops "-" along with every other
                    ' character that is not a digit or a dot.
                    If DGV_Display1.Rows(rr).Cells(9).Value Is Nothing Then
                    Else

                        Dim strnumeric As String = DGV_Display1.Rows(rr).Cells(9).Value
                        If strnumeric = Nothing Then
                        Else
                            For Each crStr As Char In strnumeric

                                If crStr = "." OrElse crStr = "0" OrElse crStr = "1" OrElse crStr = "2" OrElse crStr = "3" OrElse crStr = "4" OrElse crStr = "5" OrElse crStr = "6" OrElse crStr = "7" OrElse crStr = "8" OrElse crStr = "9" Then
                                Else
                                    strnumeric = strnumeric.Replace(crStr, String.Empty)
                                End If
                            Next
                        End If

                        DGV_Display1.Rows(rr).Cells(9).Value = strnumeric
                    End If

                Next

            Catch ex As Exception
            End Try


            ' Both amount columns in the grid are right-aligned.
            DGV_Display1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            DGV_Display1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName serves as both the function name recorded in the activity log and the base
            ' name of the new sheet.
            GFName = "InvTrans_Extract"

            Try
                Try
                    ' The ALg and ActivityLog fields are filled before TCAAT_AddTo_Table(1) is
                    ' called. Each workbook lookup has its own Try, so having no active workbook
                    ' leaves that field at its previous value. A failure anywhere in logging does
                    ' not stop the export.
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
                ALgReintFld = "Ledger Vouchers"

                TCAAT_AddTo_Table(1)
            Catch ex As Exception
            End Try

            ' Comparing RowCount to Nothing is a test for zero. An empty result still gets a new,
            ' renamed sheet; "No Records Found" is written into it further down.
            If DGV_Display1.RowCount = Nothing Then
                ' Worksheets.Add with After places the sheet right after the current one and makes
                ' it active, so every later ActiveSheet call acts on it. If the rename to the name
                ' from ListOfSheetNames fails, the sheet keeps the default name Excel gave it.
                Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim newColTitle As String
                newColTitle = GFName
                Try
                    Dim UniqueName As String = ListOfSheetNames(newColTitle)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = UniqueName
                Catch ex As Exception
                End Try

            Else

                Dim NewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim newColTitle As String
                newColTitle = GFName

                Try
                    Dim UniqueName As String = ListOfSheetNames(newColTitle)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = UniqueName
                Catch ex As Exception
                End Try


                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                For i As Integer = 0 To DGV_Display1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display1.Columns(i).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid data moves through the clipboard. The grid is selected whole,
                    ' copied as tab-separated Unicode text without headers, and pasted starting at
                    ' A2. The target range ends at column ConvertToLetter(ColumnCount) and row
                    ' RowCount + 1, so 40 grid rows fill rows 2 to 41. The user's clipboard
                    ' contents are replaced and then cleared.
                    DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display1.SelectAll()

                    Dim s As String = TryCast(DGV_Display1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    System.Windows.Forms.Clipboard.SetText(s, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(DGV_Display1.ColumnCount) & DGV_Display1.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Each column is widened by AutoFit and then capped. Any column wider than 80 is
                ' set to 80 with wrapping on, so long text breaks onto several lines instead of
                ' stretching the sheet.
                For i1 As Integer = 0 To CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.select

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1).select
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

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Try
                    ' Column A (the dates) and columns D, E and F (quantity, unit and rate from
                    ' grid cells 3 to 5) are right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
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
            End If

            Try

                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select ' Selects all the cells within a worksheet
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Header cells are checked from column 20 down to column 1; a header beyond column
                ' 20 is not examined.
                Dim i As Integer = 20
                Do While i >= 1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    End If
                    i -= 1
                Loop
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select ' Selects all the cells within a worksheet
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The scan runs right to left so that deleting a column shifts only columns
                ' already checked. For example, deleting column 12 moves column 13 into place 12,
                ' but 13 was already tested. Scanning left to right would step past the column
                ' that moves into the deleted one's place.
                Dim j As Integer = 20
                Do While j >= 1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "OrderDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "OrderNo" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "PartyName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If

                    j -= 1
                Loop
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.Cells(1, 1).select
            EndProgressBar()

            Try
                ' The file that the fallback parse reads is removed whether or not the fallback
                ' was used on this run.
                If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Selection.AutoFilter switches filter buttons on or off for the block around A1.
                ' The sheet is newly added, so on this path it switches them on.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' When the grid had no rows, the empty sheet added above gets this message in A1
                ' instead of data.
                If DGV_Display1.RowCount = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try

            Call Del_EmpCol()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The sheet name is recorded so that the sheet can be deleted once its filtered copy
            ' exists, when Chk_InvTrans is cleared.
            Inv_DeletedShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Catch ex As Exception
        End Try

        Try
            If Chk_InvTrans.Checked = True Then

            Else
                ' The used range is filtered on its second column, matching SelectedLedgerName.
                ' Rows for other ledgers within the same vouchers are hidden before the copy.
                Dim rgV As Object
                rgV = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Globals.ThisAddIn.Application.ActiveSheet.Range("" & rgV & "").AutoFilter(Field:=2, Criteria1:="" & SelectedLedgerName & "")

                Try
                    Call GlobalVariable1.LV_LoadGlobalVariables()

                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Only the rows left visible by the filter, with the header row, are copied.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.SpecialCells(XlCellType.xlCellTypeVisible).Copy


                    Dim sheetname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The copy's name is the current sheet name with every "$" removed and "_EC"
                    ' appended, so "InvTrans_Extract" becomes "InvTrans_Extract_EC". A result
                    ' longer than 31 characters, Excel's limit for sheet names, is replaced by
                    ' "ExtractVisibleCells". ListOfSheetNames is then applied to whichever name
                    ' results.
                    Dim SheetTempName As String = sheetname.Replace("$", "")
                    SheetTempName = SheetTempName + "_EC"
                    If SheetTempName.Length > 31 Then
                        SheetTempName = "ExtractVisibleCells"
                    End If
                    SheetTempName = ListOfSheetNames(SheetTempName)
                    ' The added sheet becomes active, so the paste and the rename both act on it.
                    ' Setting CutCopyMode to False ends Excel's copy mode afterwards.
                    Globals.ThisAddIn.Application.Sheets.Add(After:=Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                    Globals.ThisAddIn.Application.ActiveSheet.Paste
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetTempName
                    Globals.ThisAddIn.Application.CutCopyMode = False

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With alerts off, the unfiltered sheet is deleted without a prompt, leaving the
                ' copy as the result.
                Globals.ThisAddIn.Application.Sheets(Inv_DeletedShtName).Delete

            End If

        Catch ex As Exception
        End Try

        ' This now names the copy when Chk_InvTrans is cleared, or the original sheet when it is
        ' checked. Classify_LedgerName runs with that sheet active, and any error it raises is
        ' discarded.
        Inv_DeletedShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            Classify_LedgerName()
        Catch ex As Exception
        End Try

        If Chk_InvTrans.Checked = True Then

            Try

                ' Row 1 is searched for a cell whose whole content is "DebitValue", ignoring case.
                ' If none is found, Find returns Nothing, the Select throws, and the catch
                ' searches for "Debit Value" instead. The found cell's address is passed through
                ' REMOVEALPHA, and the result is used as both ends of the Columns range to delete.
                ' An exception raised inside the catch is not handled here and leaves the method.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Find(What:="DebitValue", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select
                Dim SS As String = Globals.ThisAddIn.Application.Selection.Address
                SS = REMOVEALPHA(SS)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(SS & ":" & SS & "").Delete

            Catch ex1 As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Find(What:="Debit Value", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, _
                MatchCase:=False, SearchFormat:=False).Select
                Dim SS As String = Globals.ThisAddIn.Application.Selection.Address
                SS = REMOVEALPHA(SS)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(SS & ":" & SS & "").Delete
            End Try

            Try

                ' The credit header cell is found the same way, and its text is replaced with
                ' "Details". Assigning plain text to FormulaR1C1 stores it as text, and the values
                ' below it are not changed.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Find(What:="CreditValue", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, _
                    MatchCase:=False, SearchFormat:=False).Select
                Dim SS1 As String = Globals.ThisAddIn.Application.Selection.Address
                SS1 = REMOVEALPHA(SS1)

                Globals.ThisAddIn.Application.ActiveSheet.Range(SS1 & "1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Details"

            Catch ex As Exception

                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Find(What:="Credit Value", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, _
                LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, _
                MatchCase:=False, SearchFormat:=False).Select
                Dim SS1 As String = Globals.ThisAddIn.Application.Selection.Address
                SS1 = REMOVEALPHA(SS1)

                Globals.ThisAddIn.Application.ActiveSheet.Range(SS1 & "1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Details"

            End Try

        End If


    End Sub



    ''' <summary>
    ''' Only the exact two-character strings "01" to "12" map to short month names. Any other input
    ''' is returned unchanged, so "4" stays "4" and "13" stays "13".
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception
        End Try
        Return Num
    End Function
End Class
