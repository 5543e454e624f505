' Pulls purchase vouchers from the accounting server over its XML interface, turns each voucher
' into one DataGridView row per ledger line, and copies the grid into a new worksheet of the
' active Excel workbook. The request text is placed in the shared GlobalVariable1.RequestXML just
' before Response_TallyRequest is called. The reply is stripped of some entities and control
' characters before XmlDocument parses it, and a file-based fallback is used when parsing fails.
' The grid's six positional columns carry date, ledger, voucher type, number, debit and credit.
' GlobalVariable1 receives the activity-log details before the sheet is built, formatted and given
' fixed header labels, and an empty result leaves a "No Records Found" notice instead.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extract in one pass: request, clean, parse, fill DGV_PurchaseExtract, then
    ''' build and format the sheet. Each way out of the method passes through
    ''' GlobalVariable1.EndProgressBar, either on an error path or at the normal finish before the
    ''' empty-sheet check.
    ''' </summary>
    Private Sub Purchase_ExtractNewLogic()
        ' Alerts and screen redraw are turned off so sheet creation, pasting and formatting run
        ' without prompts. The connection and parsing error paths turn ScreenUpdating back on
        ' before leaving.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim GetAllLedgersResponse As String = Nothing
        Try
            GlobalVariable1.RequestXML = Nothing
            Try
                ' The gateway option sends the report request with no date variables, so no period
                ' is passed. The custom option adds SVFROMDATE and SVTODATE taken from the two
                ' date pickers.
                If Rb_TallyGateway.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are written as day/month/year without zero padding, so 5 April 2023
                    ' becomes 5/4/2023. If neither option is checked, RequestXML stays Nothing
                    ' from the reset above.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Purchase Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Purchase Vouchers"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                GetAllLedgersResponse = Nothing
                ' Response_TallyRequest takes no argument, and the only request text prepared for
                ' it is the shared GlobalVariable1.RequestXML set just above. Any exception raised
                ' here reaches the catch below, which reports it as a connection error.
                GetAllLedgersResponse = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every question mark from the reply. A Nothing reply makes Replace
                    ' throw; that exception is swallowed, and the empty check further down then
                    ' handles the reply.
                    GetAllLedgersResponse = GetAllLedgersResponse.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failed connection ends the progress bar, restores redraw and shows the
                ' message, and the grid and workbook are left untouched.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic, comparing a String with = Nothing is true for both Nothing and an
            ' empty string, so an empty reply also stops here without any message.
            If GetAllLedgersResponse = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim Response_Input As String = GetAllLedgersResponse
                ' Removes encoded carriage returns, line feeds and &quot; entities from the raw
                ' text before parsing. Quotes inside values therefore vanish rather than being
                ' decoded; for example, a name sent as A&quot;B is read as AB.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim Response_Output As String = regex.Replace(Response_Input, String.Empty)
                GetAllLedgersResponse = Response_Output
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow. It is turned into a
                ' space first so that it does not make Load throw.
                GetAllLedgersResponse = GetAllLedgersResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New XmlDocument
                Try
                    ' Parses straight from the cleaned string. If that throws, GetNewXMLFile is
                    ' given the same text and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead; this method deletes that file near its end. A second
                    ' failure here ends the extract through the catch further down.
                    xmlDoc.Load(New StringReader(GetAllLedgersResponse))
                Catch ex As Exception
                    GetNewXMLFile(GetAllLedgersResponse)

                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Try
                    ' Columns are used by index everywhere below: 0 date, 1 ledger name, 2 voucher
                    ' type, 3 voucher number, 4 debit, 5 credit. A failure while setting them up
                    ' is ignored.
                    DGV_PurchaseExtract.ColumnCount = 6
                    DGV_PurchaseExtract.Columns(0).Name = "Date"
                    DGV_PurchaseExtract.Columns(1).Name = "Particulars"
                    DGV_PurchaseExtract.Columns(2).Name = "Vch_Type"
                    DGV_PurchaseExtract.Columns(3).Name = "VchNo"
                    DGV_PurchaseExtract.Columns(4).Name = "DebitAmount"
                    DGV_PurchaseExtract.Columns(5).Name = "CreditAmount"
                Catch ex As Exception

                End Try


                ' The XPath is absolute, so only VOUCHER elements directly under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE are read. Any other layout gives an empty list
                ' and no rows.
                Dim PurchaseVoucher As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                For Each vouchernode As XmlNode In PurchaseVoucher
                    Dim dateValue As String = Nothing
                    Dim VchTypeValue As String = Nothing
                    Dim VchNoValue As String = Nothing
                    Dim GoDateValue As String = Nothing
                    Try
                        ' A missing child makes SelectSingleNode return Nothing and InnerText
                        ' throw. The catch leaves the field as Nothing, which later shows as a
                        ' blank cell.
                        dateValue = vouchernode.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VchTypeValue = vouchernode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VchNoValue = vouchernode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' DATE is read as yyyyMMdd. CDate is tried on a dd/MM/yyyy rearrangement,
                        ' and whether it succeeds or throws, the cell text becomes day, month name
                        ' and year; for example, 20230415 gives "15 " & getMonthName("04") & "
                        ' 2023". A value shorter than eight characters makes the Substring in the
                        ' catch throw, which ends the whole extract through the error message
                        ' below.
                        If dateValue IsNot Nothing AndAlso dateValue <> "" Then

                            GoDateValue = (CDate(dateValue.Substring(6, 2) & "/" & dateValue.Substring(4, 2) & "/" & dateValue.Substring(0, 4)))
                            GoDateValue = dateValue.Substring(6, 2) & " " & getMonthName(dateValue.Substring(4, 2)) & " " & dateValue.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        GoDateValue = dateValue.Substring(6, 2) & " " & getMonthName(dateValue.Substring(4, 2)) & " " & dateValue.Substring(0, 4)
                    End Try

                    ' The voucher's first row is added with date, type and number only. The first
                    ' ledger line found below fills in its Particulars and amount, and every later
                    ' line adds a row of its own that repeats these three values.
                    DGV_PurchaseExtract.Rows.Add()
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = GoDateValue
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VchTypeValue
                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VchNoValue
                    If True Then
                        Dim LedgerEntriesList = vouchernode.SelectNodes("LEDGERENTRIES.LIST")
                        ' flag_value counts ledger lines across all three collections of the
                        ' voucher: LEDGERENTRIES, ALLLEDGERENTRIES and the inventory allocations.
                        ' Only the voucher's very first line, from whichever collection holds it,
                        ' reuses the row above. A voucher with no lines keeps a single row with
                        ' blank Particulars and amounts.
                        Dim flag_value As Integer = 0
                        For Each LedgerNode As XmlNode In LedgerEntriesList
                            If flag_value = 0 Then
                                Dim Ledger_Name As String = ""
                                Dim Ledger_Amount As String = ""
                                Try
                                    ' If LEDGERNAME is missing, neither field is read. If only
                                    ' AMOUNT is missing, the name is kept and the amount stays
                                    ' empty, which ends up as an empty credit cell.
                                    Ledger_Name = LedgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Ledger_Amount = LedgerNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = Ledger_Name

                                ' A minus sign anywhere in the text sends the amount to the debit
                                ' column with the sign removed; otherwise it goes to credit. For
                                ' example, -1500.00 becomes debit 1500.00, while 2500.00 becomes
                                ' credit 2500.00.
                                If Ledger_Amount.Contains("-") Then
                                    ' Text that contains = is split on it, and only the second
                                    ' piece is kept, with the rupee prefix removed. Any characters
                                    ' left over are stripped later by the clean-up loop over the
                                    ' amount columns.
                                    If Ledger_Amount.Contains("=") Then
                                        Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Vch_Amount_Split(1).Replace("-₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Ledger_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Ledger_Amount.Contains("=") Then
                                        Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Vch_Amount_Split(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Ledger_Amount
                                    End If
                                End If
                            Else
                                ' A later ledger line gets a new row carrying the voucher's date,
                                ' type and number. Its name and amount are then filled by the same
                                ' debit and credit rule as the first line.
                                DGV_PurchaseExtract.Rows.Add()
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = GoDateValue
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VchTypeValue
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VchNoValue
                                Dim Ledger_Name As String = ""
                                Dim Ledger_Amount As String = ""
                                Try
                                    Ledger_Name = LedgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Ledger_Amount = LedgerNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = Ledger_Name

                                If Ledger_Amount.Contains("-") Then
                                    If Ledger_Amount.Contains("=") Then
                                        Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Vch_Amount_Split(1).Replace("-₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Ledger_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Ledger_Amount.Contains("=") Then
                                        Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Vch_Amount_Split(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Ledger_Amount
                                    End If
                                End If
                            End If
                            flag_value = flag_value + 1
                        Next
                        Try

                            ' ALLLEDGERENTRIES.LIST lines are appended after the
                            ' LEDGERENTRIES.LIST ones using the same row rules. A failure anywhere
                            ' in this loop is swallowed, and the rows written so far are kept.
                            Dim AllLedgerEntriesList = vouchernode.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each AllLedgerNode As XmlNode In AllLedgerEntriesList
                                If flag_value = 0 Then
                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amount As String = ""
                                    Try
                                        Ledger_Name = AllLedgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amount = AllLedgerNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = Ledger_Name

                                    If Ledger_Amount.Contains("-") Then
                                        If Ledger_Amount.Contains("=") Then
                                            Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Vch_Amount_Split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Ledger_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amount.Contains("=") Then
                                            Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Vch_Amount_Split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Ledger_Amount
                                        End If

                                    End If
                                Else
                                    DGV_PurchaseExtract.Rows.Add()
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = GoDateValue
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VchTypeValue
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VchNoValue
                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amount As String = ""
                                    Try
                                        Ledger_Name = AllLedgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amount = AllLedgerNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = Ledger_Name

                                    If Ledger_Amount.Contains("-") Then
                                        If Ledger_Amount.Contains("=") Then
                                            Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Vch_Amount_Split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Ledger_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amount.Contains("=") Then
                                            Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Vch_Amount_Split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Ledger_Amount
                                        End If
                                    End If
                                End If
                                flag_value = flag_value + 1
                            Next
                        Catch ex As Exception

                        End Try

                        'Vch Items Details
                        Dim VchItemList = vouchernode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        Try

                            ' Ledger allocations nested under inventory entries are flattened in
                            ' the same way, so each item line's accounting side appears as further
                            ' ledger rows of the voucher. As above, a failure only stops this
                            ' loop.
                            For Each AllInvtoryenode As XmlNode In VchItemList
                                If flag_value = 0 Then
                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amount As String = ""
                                    Try
                                        Ledger_Name = AllInvtoryenode.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amount = AllInvtoryenode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = Ledger_Name

                                    If Ledger_Amount.Contains("-") Then
                                        If Ledger_Amount.Contains("=") Then
                                            Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Vch_Amount_Split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Ledger_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amount.Contains("=") Then
                                            Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Vch_Amount_Split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Ledger_Amount
                                        End If
                                    End If
                                Else
                                    DGV_PurchaseExtract.Rows.Add()
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(0).Value = GoDateValue
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(2).Value = VchTypeValue
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(3).Value = VchNoValue
                                    Dim Ledger_Name As String = ""
                                    Dim Ledger_Amount As String = ""
                                    Try
                                        Ledger_Name = AllInvtoryenode.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledger_Amount = AllInvtoryenode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(1).Value = Ledger_Name

                                    If Ledger_Amount.Contains("-") Then
                                        If Ledger_Amount.Contains("=") Then
                                            Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Vch_Amount_Split(1).Replace("-₹ ", "")
                                        Else
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(4).Value = Ledger_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Ledger_Amount.Contains("=") Then
                                            Dim Vch_Amount_Split = Ledger_Amount.Split("=")
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Vch_Amount_Split(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_PurchaseExtract.Rows(DGV_PurchaseExtract.RowCount - 1).Cells(5).Value = Ledger_Amount
                                        End If
                                    End If
                                End If
                                flag_value = flag_value + 1
                            Next

                        Catch ex As Exception

                        End Try
                    End If
                Next
            Catch ex As Exception
                ' A parse or grid failure not caught closer in ends the progress bar, shows the
                ' message and leaves before any worksheet is created. Rows already added stay in
                ' the grid.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            'Keep only digits and the decimal point in the amount columns
            Try

                ' Cleans up the amount columns. Debit first loses its minus signs, then both
                ' columns keep only digits and the decimal point; for example, "1,234.50 Dr"
                ' becomes "1234.50". An empty cell text is skipped, because "" <> Nothing is
                ' false.
                For i As Integer = 0 To DGV_PurchaseExtract.Rows.Count - 1 Step 1
                    If DGV_PurchaseExtract.Rows(i).Cells(4).Value Is Nothing Then
                    Else
                        DGV_PurchaseExtract.Rows(i).Cells(4).Value = DGV_PurchaseExtract.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim cellValue As String = DGV_PurchaseExtract.Rows(i).Cells(4).Value
                        If cellValue <> Nothing Then
                            ' The loop walks the original string while replacements build a new
                            ' cellValue, so each unwanted character is removed everywhere at its
                            ' first sighting and later repeats change nothing.
                            For Each c In cellValue
                                If Not "0123456789.".Contains(c) Then
                                    cellValue = cellValue.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_PurchaseExtract.Rows(i).Cells(4).Value = cellValue
                    End If
                    If DGV_PurchaseExtract.Rows(i).Cells(5).Value Is Nothing Then
                    Else
                        Dim cellValue As String = DGV_PurchaseExtract.Rows(i).Cells(5).Value
                        If cellValue <> Nothing Then
                            For Each c In cellValue
                                If Not "0123456789.".Contains(c) Then
                                    cellValue = cellValue.Replace(c, String.Empty)
                                End If
                            Next
                        End If
                        DGV_PurchaseExtract.Rows(i).Cells(5).Value = cellValue
                    End If
                Next
            Catch ex As Exception

            End Try
            ' This right alignment affects only the grid display. The sheet gets its own alignment
            ' after the paste.
            DGV_PurchaseExtract.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_PurchaseExtract.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName names this run for the activity log. The ALgRe and ActivityLog fields are
            ' filled from it and from the active workbook before TCAAT_AddTo_Table(1) is called,
            ' and each workbook lookup may fail on its own without stopping the rest.
            GlobalVariable1.GFName = "PurchaseRegister_Extract"
            Try
                Try
                    GlobalVariable1.GetCompanyName()
                Catch ex As Exception

                End Try
                GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld

                Try
                    ' These names are read before the new sheet is added, so they describe the
                    ' workbook and sheet that were active when the extract started.
                    GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                Catch ex As Exception

                End Try
                GlobalVariable1.ALgReintFld = "Purchase - Extract"
                GlobalVariable1.TCAAT_AddTo_Table(1)
            Catch ex As Exception

            End Try

            ' Both branches insert a new sheet after the active one, which Excel then makes
            ' active. Each tries to rename it to Vch_ plus the text ListOfSheetNames returns for
            ' PurchaseReg_Vouchers; if the rename fails, the sheet keeps Excel's default name.
            ' Only a non-empty grid is written out.
            If DGV_PurchaseExtract.RowCount = 0 Then
                Dim Sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtName = "PurchaseReg_Vouchers"
                Try
                    Dim ShtLtr As String = GlobalVariable1.ListOfSheetNames(shtName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & ShtLtr
                Catch ex As Exception

                End Try
            Else
                Dim Sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim shtName = "PurchaseReg_Vouchers"
                Try
                    Dim ShtLtr As String = GlobalVariable1.ListOfSheetNames(shtName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & ShtLtr
                Catch ex As Exception

                End Try
                ' Deleted_ShtName records the new sheet's name as it stands after the rename
                ' attempt.
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                'Delimiters
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' Copies the grid's header text into row 1. These labels are replaced with fixed
                ' ones near the end of the method.
                For i As Integer = 0 To DGV_PurchaseExtract.Columns.Count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_PurchaseExtract.Columns(i).HeaderText.ToString
                Next

                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid is copied as Unicode tab-separated text without headers, which
                    ' replaces and then clears the user's clipboard.
                    DGV_PurchaseExtract.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_PurchaseExtract.SelectAll()
                    Dim Datainclip As String = TryCast(DGV_PurchaseExtract.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(Datainclip, TextDataFormat.UnicodeText)

                    ' The paste target starts at A2, below the header row. With 6 columns and 40
                    ' rows, it runs from A2 to the column letter ConvertToLetter returns for 6, at
                    ' row 41.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_PurchaseExtract.ColumnCount) & DGV_PurchaseExtract.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' The late-bound sheet reference is handed to releaseObject1 once the paste is
                ' done. Later steps reach the sheet again through ActiveSheet.
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' The whole used range is first set to top-left. The header row is then centred,
                ' and after AutoFit any column wider than 80 is capped and wrapped.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                'HeaderFreeze
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                'Headers Alignment
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' UsedRange.Columns.Count is read on each pass, and each column is selected so
                ' that Selection.ColumnWidth refers to it. For example, a column autofitted to 95
                ' is set to 80 and gets wrapping.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next

                Try
                    ' E and F hold debit and credit, so only those two columns get the Comma
                    ' style. A failure here is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try
                    ' Right-aligns columns A, D, E and F, overriding the left alignment given
                    ' earlier to the used range and column A. Application.Cells refers to the
                    ' active sheet.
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
            GlobalVariable1.EndProgressBar()

            Globals.ThisAddIn.Application.Cells(1, 1).select()
            Try
                ' Deletes the fallback file used when the reply could not be parsed from memory,
                ' whether or not that path was taken this time.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns AutoFilter on for the region around A1, which includes the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' Both calls share one Try, so a failure in HormoniseColName skips
                ' HormoniseWorksheetName.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try
                ' If A2 through E2 are all empty, the sheet counts as having no data. Every cell
                ' of the full 16384-column by 1048576-row grid is cleared, the notice is written,
                ' and NoRecordFoundStatus is set to the text "True". The method then leaves before
                ' the header relabelling. This also covers the empty-grid branch, where nothing
                ' was pasted.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
               Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
               Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
               Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
               Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    NoRecordFoundStatus = "True"
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Row 1 gets fixed labels that replace the ones copied from the grid headers. The
                ' third label is VchType, while the grid column is named Vch_Type.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Date"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Particulars"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "VchType"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "VchNo"
                Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DebitAmount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CreditAmount"
            Catch ex As Exception

            End Try



            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Failures that reach here end the progress bar and show their message.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

End Class
