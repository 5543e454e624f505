' Fetches sales vouchers for the chosen period as XML from an export request, turns each voucher
' into one row of the DGV_Display_Vch grid, and writes that grid to a new worksheet in the active
' workbook. The request text goes through the shared RequestXML and gReSecFld fields before
' Response_TallyRequest is called, and the raw reply is cleaned before it is parsed. Per-voucher
' sums are kept in shared form fields (InvoiceTotalAmount, TaxableAmountWithMultiple and the four
' tax sums), which are reset for each voucher. The grid reaches the sheet through the clipboard,
' and then columns N, P, R and T are filled as percentages of column K.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports Microsoft.VisualBasic

Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass: it checks the dates, requests the data, parses it, fills
    ''' the grid, pastes the grid into a new sheet and formats it. Any exception that reaches the
    ''' outermost handler ends the progress bar and shows the exception message. Many single steps
    ''' sit in their own empty Try/Catch blocks. A failure there skips only that step, and the run
    ''' carries on with whatever values were already set, often Nothing.
    ''' </summary>
    Private Sub SalesBasic()
        ' Alerts and screen redraw are switched off so that the many Select, Paste and Replace
        ' calls on the sheet run without prompts and without flicker. ScreenUpdating is switched
        ' back on only on the early-exit paths that set it explicitly further down.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so the time of day held by the pickers cannot make
            ' equal dates look out of order. This return comes before the progress bar starts, so
            ' there is no EndProgressBar call to match on this path.
            If Dtp_StartDate_Vch.Value.Date > Dtp_EndDate_Vch.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' Every return after this point calls EndProgressBar first, so the bar never stays
            ' running after an early exit.
            STartProgressBar()

            Dim response2 As String = Nothing
            ' RequestXML is a shared field. Clearing it here means that if neither radio button is
            ' checked, the request sent below is Nothing rather than text left over from an
            ' earlier run.
            RequestXML = Nothing

            Try
                ' With the gateway option, the envelope carries no SVFROMDATE or SVTODATE, so the
                ' date pickers only pass the check above and do not limit what is requested.
                If Rb_TallyGateway_Vch.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom_Vch.Checked = True Then
                    ' The custom option puts the picker dates into SVFROMDATE and SVTODATE as
                    ' day/month/year joined with slashes. The parts are not zero-padded, so day 5
                    ' of month 4 is written as "5/4/" followed by the four-digit year.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate_Vch.Value.Day & "/" & Dtp_StartDate_Vch.Value.Month & "/" & Dtp_StartDate_Vch.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate_Vch.Value.Day & "/" & Dtp_EndDate_Vch.Value.Month & "/" & Dtp_EndDate_Vch.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Sales Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Try
                    ' gReSecFld receives the same request text as RequestXML, so both shared
                    ' fields hold the current request before Response_TallyRequest runs.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                response2 = Nothing
                ' The reply text is the only input for everything that follows. If this call
                ' throws, the handler below ends the run with a connection message.
                response2 = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply, wherever it occurs. If the
                    ' reply is Nothing, Replace throws, the error is swallowed, and the Nothing
                    ' check further down ends the run.
                    response2 = response2.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' This is the only handler that names the connection in its message. It restores
                ' ScreenUpdating itself because it returns before the normal restore points are
                ' reached.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                ' HttpReplace is also run here, outside the connection Try, so it runs once more
                ' after the request block no matter how that block ended.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string. So both a missing reply and an empty reply end the run quietly, with no
            ' message.
            If response2 = Nothing Then
                EndProgressBar()
                Return
            End If

            Try
                Dim emp As String = response2

                ' Encoded line breaks and &quot; entities are removed from the raw text before
                ' parsing. Values therefore reach the grid without embedded line breaks or double
                ' quotes.
                Dim reg As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)

                Dim str2 As String = reg.Replace(emp, "")

                ' From here on, response2 holds the cleaned text. If the regex step throws,
                ' response2 keeps the uncleaned reply and parsing goes on with that.
                response2 = str2

            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow in a document. Turning
                ' it into a space keeps the parser from rejecting the whole reply because of that
                ' one character.
                response2 = response2.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New XmlDocument

                Try
                    ' Parsing from the string is tried first. If it fails, GetNewXMLFile is given
                    ' the same text and the file at pfFolderPath\PRISAREX\T_CAAT\test_Db.XML is
                    ' loaded instead. If that load also fails, the outer handler shows the message
                    ' and ends the run.
                    xmlDoc.Load(New StringReader(response2))

                Catch ex As Exception
                    GetNewXMLFile(response2)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' The absolute path takes only VOUCHER elements directly under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE. Each match adds exactly one grid row, and the
                ' grid is never cleared here. If nothing matches, no rows are added and the
                ' zero-row check below ends the run.
                For Each VOUCHER As XmlNode In xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                    Dim Str_Date As String = Nothing
                    Dim Str_VchType As String = Nothing
                    Dim Str_VchNo As String = Nothing
                    Dim Str_PARTYLEDGERNAME As String = Nothing
                    Dim Str_NARRATION As String = Nothing
                    Dim Str_NEWDATE As String = Nothing
                    Dim Str_ITEMGSTIN As String = Nothing
                    Dim Str_REGISTRATIONTYPE As String = Nothing
                    Dim Srt_STATEName As String = Nothing
                    Dim Str_TRIMEDGSTN As String = Nothing

                    ' The running sums are shared fields, not locals. They must be reset at the
                    ' start of each voucher, or one voucher's amounts would carry into the next
                    ' row's cells.
                    InvoiceTotalAmount = 0
                    TaxableAmountWithMultiple = 0
                    IGSTAmountWithMultiple = 0
                    CGSTAmountWithMultiple = 0
                    SGSTAmountWithMultiple = 0
                    CessAmountWithMultiple = 0
                    Try
                        ' When a child element is missing, SelectSingleNode returns Nothing and
                        ' reading InnerText throws. The empty catch then leaves the local as
                        ' Nothing, and the matching grid cell ends up empty. The same pattern is
                        ' used for each header field below.
                        Str_Date = VOUCHER.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Str_VchType = VOUCHER.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        ' The test is case-sensitive. Any type name containing "Sale" is shown as
                        ' "INV", and every other type name is shown unchanged.
                        If Str_VchType.Contains("Sale") Then
                            Str_VchType = "INV"
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        Str_VchNo = VOUCHER.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Str_PARTYLEDGERNAME = VOUCHER.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Str_NARRATION = VOUCHER.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try


                    Try
                        ' The party GSTIN is shown as read, and its first two characters are also
                        ' taken separately just below.
                        Str_ITEMGSTIN = VOUCHER.SelectSingleNode("PARTYGSTIN").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        Str_REGISTRATIONTYPE = VOUCHER.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        Srt_STATEName = VOUCHER.SelectSingleNode("STATENAME").InnerText

                    Catch ex As Exception

                    End Try


                    Try
                        ' A missing GSTIN, or one shorter than two characters, makes Substring
                        ' throw. Str_TRIMEDGSTN then stays Nothing and grid cell 21 stays empty.
                        Str_TRIMEDGSTN = Str_ITEMGSTIN.Substring(0, 2)

                    Catch ex As Exception

                    End Try
                    Try
                        ' DATE is read as fixed positions: characters 0–3 are the year, 4–5 the
                        ' month and 6–7 the day. The shown value is day, month name from
                        ' getMonthName, and year, separated by spaces.
                        If Str_Date IsNot Nothing AndAlso Str_Date.Length >= 8 Then

                            Str_NEWDATE = CDate(Str_Date.Substring(6, 2) & "/" & Str_Date.Substring(4, 2) & "/" & Str_Date.Substring(0, 4))

                            Str_NEWDATE = Str_Date.Substring(6, 2) & " " & getMonthName(Str_Date.Substring(4, 2)) & " " & Str_Date.Substring(0, 4)
                        End If

                    Catch ex As Exception
                        ' A date shorter than eight characters never reaches this block; it leaves the
                        ' date cell empty.
                        Str_NEWDATE = Str_Date.Substring(6, 2) & " " & getMonthName(Str_Date.Substring(4, 2)) & " " & Str_Date.Substring(0, 4)
                    End Try
                    ' The row just added is addressed later as RowCount - 1. Every cell write for
                    ' this voucher, including those inside the entry loops below, depends on no
                    ' other row being added before the voucher is finished.
                    DGV_Display_Vch.Rows.Add()
                    ' Grid cell indexes map to sheet columns by index + 1. Cell 0 is column A, 2
                    ' is C, 3 is D and 4 is E. The voucher number and the date are written a
                    ' second time to cells 31 and 32, which become columns AF and AG.
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(0).Value = Str_VchType
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(2).Value = Str_ITEMGSTIN
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(3).Value = Str_VchNo
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(4).Value = Str_NEWDATE
                    ' Cell 21 (column V) holds the two-character prefix of the GSTIN. It is
                    ' right-aligned later but gets no number style.
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(21).Value = Str_TRIMEDGSTN
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(31).Value = Str_VchNo
                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(32).Value = Str_NEWDATE

                    ' cnt counts entries across all three entry lists of the voucher and is not
                    ' reset between them. Only the very first entry found takes the cnt = 0
                    ' branch. Every later entry, in any list, is sorted by its ledger name.
                    Dim txnAccountNodes As XmlNodeList = VOUCHER.SelectNodes("LEDGERENTRIES.LIST")
                    Dim cnt As Integer = 0
                    For Each TXN As XmlNode In txnAccountNodes
                        ' The first entry sets the amount cell (11, column L) directly. When its
                        ' amount has a minus sign, it also starts InvoiceTotalAmount, and later
                        ' unsigned-tax, non-tax negative entries add to that total.
                        If cnt = 0 Then
                            Dim LEDGERNAME As String = ""
                            Dim AMOUNT As String = ""
                            ' If LEDGERNAME or AMOUNT is missing, the value stays "". An empty
                            ' AMOUNT contains neither "-" nor "=", so in this branch it falls
                            ' through to writing "" into cell 11.
                            Try
                                LEDGERNAME = TXN.SelectSingleNode("LEDGERNAME").InnerText
                                AMOUNT = TXN.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            ' A minus sign anywhere in the amount picks this path. The sign is
                            ' dropped, so the stored invoice amount is always positive.
                            If AMOUNT.Contains("-") Then
                                If AMOUNT.Contains("=") Then
                                    Dim arssplitarray As String()
                                    ' When the amount text contains "=", only the part after the
                                    ' first "=" (index 1) is used. Any text before it is thrown
                                    ' away.
                                    arssplitarray = AMOUNT.Split("=")
                                    ' First "-₹ " is removed, and then any remaining "-". So " -₹
                                    ' 1180.00" after the "=" becomes " 1180.00", an unsigned
                                    ' value.
                                    Dim AmountFinal As String = arssplitarray(1).Replace("-₹ ", "")
                                    AmountFinal = AmountFinal.Replace("-", "")

                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AmountFinal                               'Amount
                                    ' InvoiceTotalAmount is assigned from a string, which relies
                                    ' on Visual Basic's implicit conversion to the field's type.
                                    ' Later negative non-tax entries add to this starting value.
                                    InvoiceTotalAmount = AmountFinal
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AMOUNT.Replace("-", "")                               'Amount
                                    InvoiceTotalAmount = AMOUNT.Replace("-", "")
                                End If

                            Else
                                ' A first entry with no minus sign only writes cell 11. It leaves
                                ' InvoiceTotalAmount at the 0 set for this voucher, so later
                                ' negative non-tax entries overwrite cell 11 with a total that
                                ' starts from zero.
                                If AMOUNT.Contains("=") Then
                                    Dim arssplitarray As String()
                                    arssplitarray = AMOUNT.Split("=")
                                    ' For unsigned amounts, only the exact text " ₹ " is removed,
                                    ' with a space on each side. Any other spacing around the
                                    ' symbol stays in the cell.
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = arssplitarray(1).Replace(" ₹ ", "")                  'Amount
                                Else
                                    DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AMOUNT                                 'Amount

                                End If

                            End If
                        Else
                            Dim LEDGERNAME As String = ""
                            Dim AMOUNT As String = ""
                            Try
                                LEDGERNAME = TXN.SelectSingleNode("LEDGERNAME").InnerText
                                AMOUNT = TXN.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception
                            End Try
                            ' The ledger name is lower-cased, so matching ignores case. The tests
                            ' run in the order igst, cgst, sgst, cess, and the first substring
                            ' that matches decides the column. A name that contains none of them
                            ' is treated as a non-tax amount.
                            If LCase(LEDGERNAME).Contains("igst") Then
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        ' Unlike the invoice amount, tax amounts keep their sign.
                                        ' "-₹ " becomes "-", so after the "=" the text " -₹ 90.00"
                                        ' becomes " -90.00" and is added as a negative value. A
                                        ' second IGST entry adds to the first, and cell 14 (column
                                        ' O) shows the running sum.
                                        IGSTAmountWithMultiple = IGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount

                                    Else
                                        ' Without "=", the raw amount text, minus sign included,
                                        ' is added to the sum through implicit string-to-number
                                        ' conversion.
                                        IGSTAmountWithMultiple = IGSTAmountWithMultiple + AMOUNT

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount

                                    End If
                                Else
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        ' Unsigned IGST amounts after "=" lose " ₹ " and are added
                                        ' as positive values. Cell 14 is rewritten after each
                                        ' entry, so it always shows the sum so far.
                                        IGSTAmountWithMultiple = IGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple
                                    Else
                                        IGSTAmountWithMultiple = IGSTAmountWithMultiple + AMOUNT

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount
                                    End If
                                End If
                            ElseIf LCase(LEDGERNAME).Contains("cgst") Then
                                ' CGST follows the same four cases as IGST. The signed or unsigned
                                ' value is added to CGSTAmountWithMultiple and shown in cell 16
                                ' (column Q).
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        CGSTAmountWithMultiple = CGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                    Else

                                        CGSTAmountWithMultiple = CGSTAmountWithMultiple + AMOUNT

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount
                                    End If
                                Else
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        CGSTAmountWithMultiple = CGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                    Else
                                        CGSTAmountWithMultiple = CGSTAmountWithMultiple + AMOUNT

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                    End If
                                End If
                            ElseIf LCase(LEDGERNAME).Contains("sgst") Then
                                ' SGST uses the same handling and adds into
                                ' SGSTAmountWithMultiple, which is shown in cell 18 (column S).
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        SGSTAmountWithMultiple = SGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                    Else

                                        SGSTAmountWithMultiple = SGSTAmountWithMultiple + AMOUNT
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                    End If
                                Else
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        SGSTAmountWithMultiple = SGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                    Else
                                        SGSTAmountWithMultiple = SGSTAmountWithMultiple + AMOUNT

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                    End If
                                End If
                            ElseIf LCase(LEDGERNAME).Contains("cess") Then
                                ' Cess uses the same handling and adds into
                                ' CessAmountWithMultiple, which is shown in cell 20 (column U).
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        CessAmountWithMultiple = CessAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                    Else

                                        CessAmountWithMultiple = CessAmountWithMultiple + AMOUNT
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                    End If
                                Else
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        CessAmountWithMultiple = CessAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                    Else
                                        CessAmountWithMultiple = CessAmountWithMultiple + AMOUNT
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                    End If
                                End If
                            Else
                                ' A non-tax entry with a minus sign is counted toward the invoice
                                ' amount with its sign removed. It adds to the value started by
                                ' the first entry and rewrites cell 11.
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        Dim AmountFinal As String = arssplitarray(1).Replace("-₹ ", "")
                                        AmountFinal = AmountFinal.Replace("-", "")

                                        ' Example: if the first entry set the total to 1000 and
                                        ' this entry's text after "=" is " -₹ 180.00", the text
                                        ' becomes " 180.00" and cell 11 becomes 1180.
                                        InvoiceTotalAmount = InvoiceTotalAmount + AmountFinal
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = InvoiceTotalAmount                               'Amount
                                    Else
                                        InvoiceTotalAmount = InvoiceTotalAmount + AMOUNT.Replace("-", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = InvoiceTotalAmount                               'Amount
                                    End If
                                Else
                                    ' A non-tax entry without a minus sign is counted as taxable
                                    ' value and summed into TaxableAmountWithMultiple. The sum is
                                    ' shown in cell 10 (column K), the base for the percentage
                                    ' columns built on the sheet.
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        ' Example: two unsigned sales entries with " ₹ 500.00" and
                                        ' " ₹ 300.00" after "=" leave cell 10 at 800.
                                        TaxableAmountWithMultiple = TaxableAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = TaxableAmountWithMultiple
                                    Else
                                        TaxableAmountWithMultiple = TaxableAmountWithMultiple + AMOUNT
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = TaxableAmountWithMultiple
                                    End If
                                End If
                            End If
                        End If
                        ' The counter goes up after every entry, whichever branch handled it, so
                        ' the first-entry branch runs at most once per voucher.
                        cnt = cnt + 1
                    Next

                    Try
                        ' cnt carries over from the loop above, so here the first-entry branch
                        ' runs only when LEDGERENTRIES.LIST had no entries. Because this loop has
                        ' its own Try, an error here stops only the rest of this list for this
                        ' voucher. The row and any cells already written stay.
                        Dim txnAccountNodes_ As XmlNodeList = VOUCHER.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each TXN_ As XmlNode In txnAccountNodes_
                            ' Same first-entry handling as in the LEDGERENTRIES.LIST loop. It sets
                            ' cell 11, and for amounts with a minus sign it also starts
                            ' InvoiceTotalAmount.
                            If cnt = 0 Then
                                Dim LEDGERNAME As String = ""
                                Dim AMOUNT As String = ""
                                Try
                                    LEDGERNAME = TXN_.SelectSingleNode("LEDGERNAME").InnerText
                                    AMOUNT = TXN_.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        Dim AmountFinal As String = arssplitarray(1).Replace("-₹ ", "")
                                        AmountFinal = AmountFinal.Replace("-", "")

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AmountFinal                               'Amount
                                        InvoiceTotalAmount = AmountFinal
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AMOUNT.Replace("-", "")                               'Amount
                                        InvoiceTotalAmount = AMOUNT.Replace("-", "")
                                    End If

                                Else
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = arssplitarray(1).Replace(" ₹ ", "")                  'Amount
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AMOUNT                                 'Amount

                                    End If

                                End If
                            Else
                                Dim LEDGERNAME As String = ""
                                Dim AMOUNT As String = ""
                                Try
                                    LEDGERNAME = TXN_.SelectSingleNode("LEDGERNAME").InnerText
                                    AMOUNT = TXN_.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                ' The ledger-name sorting is a copy of the one above. Sums from
                                ' this list add onto whatever the earlier list already put into
                                ' the same shared fields.
                                If LCase(LEDGERNAME).Contains("igst") Then
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            IGSTAmountWithMultiple = IGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount

                                        Else
                                            IGSTAmountWithMultiple = IGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount

                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            IGSTAmountWithMultiple = IGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple
                                        Else
                                            IGSTAmountWithMultiple = IGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount
                                        End If
                                    End If
                                ElseIf LCase(LEDGERNAME).Contains("cgst") Then
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            CGSTAmountWithMultiple = CGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                        Else

                                            CGSTAmountWithMultiple = CGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount
                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            CGSTAmountWithMultiple = CGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                        Else
                                            CGSTAmountWithMultiple = CGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                        End If
                                    End If
                                ElseIf LCase(LEDGERNAME).Contains("sgst") Then
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            SGSTAmountWithMultiple = SGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                        Else

                                            SGSTAmountWithMultiple = SGSTAmountWithMultiple + AMOUNT
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            SGSTAmountWithMultiple = SGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                        Else
                                            SGSTAmountWithMultiple = SGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                        End If
                                    End If
                                ElseIf LCase(LEDGERNAME).Contains("cess") Then
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            CessAmountWithMultiple = CessAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                        Else

                                            CessAmountWithMultiple = CessAmountWithMultiple + AMOUNT
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            CessAmountWithMultiple = CessAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                        Else
                                            CessAmountWithMultiple = CessAmountWithMultiple + AMOUNT
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                        End If
                                    End If
                                Else
                                    ' Negative non-tax entries in this list also add to
                                    ' InvoiceTotalAmount. Positive ones add to the taxable sum in
                                    ' cell 10.
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            Dim AmountFinal As String = arssplitarray(1).Replace("-₹ ", "")
                                            AmountFinal = AmountFinal.Replace("-", "")

                                            InvoiceTotalAmount = InvoiceTotalAmount + AmountFinal
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = InvoiceTotalAmount                               'Amount
                                        Else
                                            InvoiceTotalAmount = InvoiceTotalAmount + AMOUNT.Replace("-", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = InvoiceTotalAmount                               'Amount
                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            TaxableAmountWithMultiple = TaxableAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = TaxableAmountWithMultiple
                                        Else
                                            TaxableAmountWithMultiple = TaxableAmountWithMultiple + AMOUNT
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = TaxableAmountWithMultiple
                                        End If
                                    End If
                                End If
                            End If

                            ' The shared counter keeps growing, so the inventory loop below sees
                            ' how many entries the two ledger lists already used.
                            cnt = cnt + 1
                        Next
                    Catch ex As Exception

                    End Try
                    Try
                        ' The path goes one level down, taking ACCOUNTINGALLOCATIONS.LIST under
                        ' each ALLINVENTORYENTRIES.LIST. Each allocation counts as one entry,
                        ' sorted by the same rules and added into the same per-voucher sums.
                        Dim txnInventoryNodes As XmlNodeList = VOUCHER.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each TXN As XmlNode In txnInventoryNodes
                            ' This branch runs only for a voucher whose two ledger lists were both
                            ' empty, so its first inventory allocation provides the invoice
                            ' amount.
                            If cnt = 0 Then
                                Dim LEDGERNAME As String = ""
                                Dim AMOUNT As String = ""
                                Try
                                    LEDGERNAME = TXN.SelectSingleNode("LEDGERNAME").InnerText
                                    AMOUNT = TXN.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                If AMOUNT.Contains("-") Then
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        Dim AmountFinal As String = arssplitarray(1).Replace("-₹ ", "")
                                        AmountFinal = AmountFinal.Replace("-", "")

                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AmountFinal                               'Amount
                                        InvoiceTotalAmount = AmountFinal
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AMOUNT.Replace("-", "")                               'Amount
                                        InvoiceTotalAmount = AMOUNT.Replace("-", "")
                                    End If

                                Else
                                    If AMOUNT.Contains("=") Then
                                        Dim arssplitarray As String()
                                        arssplitarray = AMOUNT.Split("=")
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = arssplitarray(1).Replace(" ₹ ", "")                  'Amount
                                    Else
                                        DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = AMOUNT                                 'Amount

                                    End If

                                End If
                            Else
                                Dim LEDGERNAME As String = ""
                                Dim AMOUNT As String = ""
                                Try
                                    LEDGERNAME = TXN.SelectSingleNode("LEDGERNAME").InnerText
                                    AMOUNT = TXN.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception
                                End Try
                                If LCase(LEDGERNAME).Contains("igst") Then
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            IGSTAmountWithMultiple = IGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount

                                        Else
                                            IGSTAmountWithMultiple = IGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount

                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            IGSTAmountWithMultiple = IGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple
                                        Else
                                            IGSTAmountWithMultiple = IGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(14).Value = IGSTAmountWithMultiple                               'Amount
                                        End If
                                    End If
                                ElseIf LCase(LEDGERNAME).Contains("cgst") Then
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            CGSTAmountWithMultiple = CGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                        Else

                                            CGSTAmountWithMultiple = CGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount
                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            CGSTAmountWithMultiple = CGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                        Else
                                            CGSTAmountWithMultiple = CGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(16).Value = CGSTAmountWithMultiple                               'Amount

                                        End If
                                    End If
                                ElseIf LCase(LEDGERNAME).Contains("sgst") Then
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            SGSTAmountWithMultiple = SGSTAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                        Else

                                            SGSTAmountWithMultiple = SGSTAmountWithMultiple + AMOUNT
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            SGSTAmountWithMultiple = SGSTAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                        Else
                                            SGSTAmountWithMultiple = SGSTAmountWithMultiple + AMOUNT

                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(18).Value = SGSTAmountWithMultiple                               'Amount

                                        End If
                                    End If
                                ElseIf LCase(LEDGERNAME).Contains("cess") Then
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            CessAmountWithMultiple = CessAmountWithMultiple + arssplitarray(1).Replace("-₹ ", "-").Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                        Else

                                            CessAmountWithMultiple = CessAmountWithMultiple + AMOUNT
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            CessAmountWithMultiple = CessAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                        Else
                                            CessAmountWithMultiple = CessAmountWithMultiple + AMOUNT
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(20).Value = CessAmountWithMultiple                               'Amount

                                        End If
                                    End If
                                Else
                                    If AMOUNT.Contains("-") Then
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            Dim AmountFinal As String = arssplitarray(1).Replace("-₹ ", "")
                                            AmountFinal = AmountFinal.Replace("-", "")

                                            InvoiceTotalAmount = InvoiceTotalAmount + AmountFinal
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = InvoiceTotalAmount                               'Amount
                                        Else
                                            InvoiceTotalAmount = InvoiceTotalAmount + AMOUNT.Replace("-", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(11).Value = InvoiceTotalAmount                               'Amount
                                        End If
                                    Else
                                        If AMOUNT.Contains("=") Then
                                            Dim arssplitarray As String()
                                            arssplitarray = AMOUNT.Split("=")
                                            TaxableAmountWithMultiple = TaxableAmountWithMultiple + arssplitarray(1).Replace(" ₹ ", "")
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = TaxableAmountWithMultiple
                                        Else
                                            TaxableAmountWithMultiple = TaxableAmountWithMultiple + AMOUNT
                                            DGV_Display_Vch.Rows(DGV_Display_Vch.RowCount - 1).Cells(10).Value = TaxableAmountWithMultiple
                                        End If
                                    End If
                                End If
                            End If
                            ' Like the loop above, this loop has its own Try. An error ends only
                            ' the inventory allocations of this voucher, and the loop goes on to
                            ' the next VOUCHER.
                            cnt = cnt + 1
                        Next
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception
                ' Reached when parsing fails, when the string load and the file fallback both
                ' fail, or when an error occurs in the LEDGERENTRIES.LIST loop. Rows already added
                ' stay in the grid, but nothing is written to a sheet.
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Return
            End Try
            ' GFName is shared state. It is the base sheet name passed to ListOfSheetNames below.
            GFName = "SalesRegister"
            ' With no rows, the form is closed before any sheet is added, so the workbook is left
            ' unchanged.
            If DGV_Display_Vch.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return

            End If
            ' Worksheets.Add is called with its first argument left out and the active sheet as
            ' its second, so the new sheet is placed after the sheet that was active and becomes
            ' the active sheet. Every later ActiveSheet call refers to it.
            Dim xlNewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetName As String = GFName
            Try
                ' If ListOfSheetNames throws, or the rename is refused, the new sheet keeps the
                ' name the application gave it.
                Dim sheetName1 As String = ListOfSheetNames(sheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName1
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 receives the grid's column headers in grid order. Header i goes to column i +
            ' 1, the same mapping as the cell indexes filled above.
            For i As Integer = 0 To DGV_Display_Vch.Columns.Count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display_Vch.Columns(i).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The headers are already on the sheet, so the copy leaves them out. Only data
                ' rows are pasted, starting at row 2.
                DGV_Display_Vch.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display_Vch.SelectAll()

                ' The selected grid is read as Unicode text, with tab-separated columns and one
                ' line per row, and then placed on the system clipboard. This replaces whatever
                ' the user had on the clipboard.
                Dim str7 As String = TryCast(DGV_Display_Vch.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str7, TextDataFormat.UnicodeText)

                ' The target range runs from A2 to the last grid column, down to row RowCount + 1.
                ' For example, 33 columns and 5 vouchers give "A2:AG6".
                .Range("A2:" & ConvertToLetter(DGV_Display_Vch.ColumnCount) & CStr(DGV_Display_Vch.RowCount + 1), misValue).Select()
                .Paste()
                ' The clipboard is cleared once the paste is done. Its earlier contents are not
                ' put back.
                Clipboard.Clear()
            End With
            ' After this release, the code no longer uses xlWorkSheet. All later steps go through
            ' ActiveSheet, which is still the new sheet.
            releaseObject1(xlWorkSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before turning on FreezePanes freezes the split above row 2, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


            ' Every used column is widened to fit by the earlier AutoFit, then capped at 80. Each
            ' capped column gets wrap turned on, so long text grows in height instead of width.
            For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next i

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The alignment steps run in order, so later lines win. Column A ends left-aligned, D,
            ' E and F right-aligned, and K right-aligned with Comma style because of the K:L step
            ' below.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 11).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.Selection.Style = "Comma"


                Try
                    ' K (taxable sum) and L (invoice amount) get Comma style and right alignment.
                    ' O, Q, S and U, which hold the IGST, CGST, SGST and cess sums, get the same
                    ' treatment next.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("O:O").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("Q:Q").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("S:S").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("U:U").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    ' V holds the two-character GSTIN prefix and is right-aligned only, with no
                    ' number style, so any leading zero in the text is kept.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("V:V").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    ' AF and AG repeat the voucher number and the date from columns D and E. Here
                    ' they are only right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("AF:AG").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                ' The header row is centered and bolded again after the column-wide alignments
                ' above, which also reached row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                ' f counts the used rows, header included. With 5 vouchers, f is 6, and the
                ' percentage formulas below fill rows 2 through 6.
                Dim f As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Range("N2").Select()
                    ' Column N is IGST as a percentage of taxable value: RC[1] from N is O and
                    ' RC[-3] is K. For example, O = 180 and K = 1000 give 18.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[1]/RC[-3])*100"
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("N2:N" & f & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("N2:N" & f & "" & "").Select()
                    ' After AutoFill, the column is copied and pasted back over itself as values,
                    ' so the percentages no longer depend on K and O if those cells change later.
                    Globals.ThisAddIn.Application.Selection.Copy
                    Globals.ThisAddIn.Application.ActiveSheet.Range("N2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteValues, Excel.Constants.xlNone, False, False)
                    Globals.ThisAddIn.Application.CutCopyMode = False

                    Globals.ThisAddIn.Application.ActiveSheet.Range("N2:N" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    ' Format "0" shows whole numbers, so for example 17.6 is displayed as 18,
                    ' while the full value is still stored in the cell.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("N2:N" & f & "" & "").Select()
                    ' With LookAt set to whole cell, only cells whose entire value is 0 are
                    ' cleared, for example rows with no IGST. Values such as 10 or 0.5 are not
                    ' changed.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="",
                     LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                     MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("P2").Select()
                    ' Column P is CGST (Q, one column to the right) as a percentage of K, five
                    ' columns to the left. It goes through the same paste-as-values, format and
                    ' zero-clearing steps as N.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[1]/RC[-5])*100"
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("P2:P" & f & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("P2:P" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy
                    Globals.ThisAddIn.Application.ActiveSheet.Range("P2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteValues, Excel.Constants.xlNone, False, False)
                    Globals.ThisAddIn.Application.CutCopyMode = False

                    Globals.ThisAddIn.Application.ActiveSheet.Range("P2:P" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("P2:P" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="",
                     LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                     MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("R2").Select()
                    ' Column R is SGST (S) as a percentage of K, seven columns to the left,
                    ' handled the same way as N.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[1]/RC[-7])*100"
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("R2:R" & f & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("R2:R" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy
                    Globals.ThisAddIn.Application.ActiveSheet.Range("R2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteValues, Excel.Constants.xlNone, False, False)
                    Globals.ThisAddIn.Application.CutCopyMode = False

                    Globals.ThisAddIn.Application.ActiveSheet.Range("R2:R" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("R2:R" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="",
                     LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                     MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("T2").Select()
                    ' Column T is cess (U) as a percentage of K, nine columns to the left, handled
                    ' the same way as N.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=(RC[1]/RC[-9])*100"
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("T2:T" & f & ""))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("T2:T" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy
                    Globals.ThisAddIn.Application.ActiveSheet.Range("T2").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteValues, Excel.Constants.xlNone, False, False)
                    Globals.ThisAddIn.Application.CutCopyMode = False

                    Globals.ThisAddIn.Application.ActiveSheet.Range("T2:T" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("T2:T" & f & "" & "").Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="",
                     LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                     MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try
            ' FreezeHeaderRow runs after all the column formatting, once the formatting steps have
            ' finished selecting cells.
            FreezeHeaderRow()
            Globals.ThisAddIn.Application.Cells(1, 1).select
            EndProgressBar()
            Try

                ' The file at this path is the one loaded by the fallback parse. It is deleted
                ' whether or not this run used it, and a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try

                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter without arguments switches the filter on for the region around A1,
                ' which is the header row plus the pasted data on this new sheet.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                ' Both calls share one Try, so if HormoniseColName throws, HormoniseWorksheetName
                ' is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' If the first five cells of row 2 are all empty, the sheet is treated as having
                ' no data, even though the grid had rows when it was pasted.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                    ' A1:XFD1048576 is the whole grid of a current-format worksheet, so every cell
                    ' is cleared before the single "No Records Found" text is written.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' The outermost handler catches anything not handled above, such as failures in the
            ' sheet or clipboard steps outside their own Try blocks, and shows the exception
            ' message.
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub

End Class
