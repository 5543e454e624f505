' Builds a payroll voucher report inside Excel. It sends an XML export request for vouchers,
' optionally limited to the chosen start and end dates, and parses the returned envelope. It fills
' DGV_Display with one row per pay head for each payroll voucher, merging pay heads that repeat
' across employees into running debit and credit totals, and adds a balancing "Salary Payable" row
' when a voucher lacks one. Ledger Parent and PrimaryGroup values can be added over ODBC. The grid
' is then pasted through the clipboard into a new worksheet, formatted, trimmed to the selected
' columns and logged, with optional sorting and trendlines. The labels alternate, ExportData and
' FinishSheet route the empty and populated cases through the shared sheet steps.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole report in one pass: request, parse, grid fill, optional enrichment, export to
    ''' a sheet, then cleanup. It writes shared fields read by other members (RequestXML, gReSecFld,
    ''' GFName, the ActivityLog and ALg fields, TrendLine_SheetName, TCAAT_TrendlineStatus) and
    ''' closes the form on every path that gets past validation.
    ''' </summary>
    Private Sub InputTab_Code()
        ' Equal start and end dates pass; only a start later than the end stops the run before any
        ' request is sent.
        If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            ' The progress bar started here is ended on every exit path below, including both
            ' early returns when no response arrives.
            StartProgressBar1()
            Dim response As String = Nothing
            ' RequestXML is cleared first, so if neither radio button is checked the request stays
            ' Nothing.
            RequestXML = Nothing
            Try
                ' The gateway option asks for every voucher with no period limit. The custom
                ' option adds SVFROMDATE and SVTODATE built from unpadded day, month and year
                ' joined by "/", so day 5 of month 4 starts as "5/4/".
                If Rb_TallyGateway.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "List of All Sales Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & "><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" & Chr(34) & "List of All Sales Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & "><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                Try
                    ' gReSecFld keeps the request text, which is copied into ALgReSecFld for the
                    ' activity log near the end of the run.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                response = Nothing
                ' Response_TallyRequest supplies the only XML the rest of the method parses.
                response = Response_TallyRequest()

                Try
                    ' Removes every "?" from the response. On a Nothing response the Replace
                    ' throws, the empty catch swallows it, and the Nothing check below still runs.
                    response = response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Try
                    ' A Nothing response restores screen updating, closes the form and leaves the
                    ' method before any grid or sheet work is done.
                    If response = Nothing Then
                        EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception

                ' Any other failure while building or sending the request is reported with the
                ' same message as a missing response, and the form is closed.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' This bar is ended before parsing and a second bar is started with StartProgressBar,
            ' which is a different method from StartProgressBar1 used at the start.
            EndProgressBar()
            If response = Nothing Then
                EndProgressBar()

            Else

                Try
                    Dim value As String = response
                    ' Encoded carriage returns, line feeds and quote entities are removed before
                    ' parsing, so text values reach the grid without line breaks or quote
                    ' characters.
                    Dim entityRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;",
                        RegexOptions.Compiled)
                    response = entityRegex.Replace(value, "")
                Catch ex As Exception
                End Try

                Try
                    ' Character 5 is a control character that XML 1.0 does not allow. It is
                    ' replaced with a space so that Load does not reject the whole document.
                    response = response.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try


                StartProgressBar()
                Try
                    Dim xdoc As New XmlDocument
                    Try
                        ' If the string fails to parse, GetNewXMLFile is given the response and
                        ' the file pfFolderPath\WINCER\T_CAAT\test_Db.XML is loaded instead. That
                        ' file is deleted after the sheet is built. A second load failure reaches
                        ' the outer catch and jumps to alternate.
                        xdoc.Load(New StringReader(response))
                    Catch ex As Exception
                        GetNewXMLFile(response)
                        xdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' Only VOUCHER elements at exactly this path are read, and other envelope
                    ' content is ignored.
                    Dim nodes As XmlNodeList = xdoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each node As XmlNode In nodes

                        Dim Date1 As String = ""
                        Dim Type As String = ""
                        Dim VoucherNumber As String = ""
                        Dim LedgerName As String = ""
                        Dim Narration As String = Nothing
                        Dim tt_Narration As String = Nothing
                        ' The three reads share one Try. A missing DATE leaves the type and number
                        ' empty as well, and a voucher with an empty type is skipped by the Select
                        ' Case below.
                        Try
                            Date1 = node.SelectSingleNode("DATE").InnerText
                            Type = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            LedgerName = node.SelectSingleNode("PARTYNAME").InnerText

                        Catch ex As Exception
                        End Try
                        Try

                            Narration = node.SelectSingleNode("NARRATION").InnerText

                        Catch ex As Exception

                        End Try

                        Try
                            ' DATE is read as yyyyMMdd: characters 0-3 are the year, 4-5 the month
                            ' and 6-7 the day. They are parsed exactly in that order and
                            ' reformatted as "dd MMM yyyy". The catch builds the same shape
                            ' through getMonthName when the text cannot be parsed.
                            If Date1 IsNot Nothing AndAlso Date1 <> "" Then
                                tt_Narration = Format(Date.ParseExact(Date1.Substring(0, 8), "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture), "dd MMM yyyy")
                            End If
                        Catch ex As Exception
                            ' The fallback also takes substrings up to index 8. When the DATE text
                            ' has fewer than 8 characters this throws inside the catch, which ends
                            ' the voucher loop through the outer handler.
                            tt_Narration = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                        End Try

                        ' Only vouchers whose type name equals "payroll" in any letter case
                        ' produce rows. For example "Payroll" matches, while "Payroll Adjustment"
                        ' adds nothing.
                        Select Case LCase(Type)
                            Case LCase("payroll")

                                ' row_count is the index of the first row this voucher adds. The
                                ' pay-head search, the Salary Payable check, the totals and the
                                ' rollback all start from it, so rows from different vouchers are
                                ' never merged or summed together.
                                Dim row_count As Integer
                                row_count = DGV_Display.RowCount
                                Try
                                    ' A row is added before any entries are read, carrying date,
                                    ' type and number. The first pay head of the first employee
                                    ' fills its name and amount.
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = tt_Narration
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Type
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                    ' The path crosses all category entries, so itemcount counts
                                    ' employees across every category of the voucher, not within
                                    ' one category.
                                    Dim ListOfItem As System.Xml.XmlNodeList = node.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                    Dim itemcount As Integer = 0
                                    For Each child As XmlNode In ListOfItem

                                        ' For the first employee every allocation gets its own
                                        ' row, even when two allocations share a pay head name.
                                        ' Only later employees are merged into existing rows by
                                        ' pay head.
                                        If itemcount = 0 Then
                                            Dim ListOfItem_Ledger As System.Xml.XmlNodeList = child.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                            Dim itemcount_ledger As Integer = 0

                                            ' BILLNAME and reference are declared outside the
                                            ' allocation loop. When a PAYHEADNAME or AMOUNT node
                                            ' is missing, the value from the previous allocation
                                            ' is written again.
                                            Dim BILLNAME As String = ""
                                            Dim reference As String = ""

                                            For Each child_LedgerName As XmlNode In ListOfItem_Ledger

                                                ' The first allocation reuses the row added at the
                                                ' start of the voucher, and every later one adds its
                                                ' own row.
                                                If itemcount_ledger = 0 Then
                                                    Try

                                                        BILLNAME = child_LedgerName.SelectSingleNode("PAYHEADNAME").InnerText
                                                        reference = child_LedgerName.SelectSingleNode("AMOUNT").InnerText

                                                    Catch ex As Exception

                                                    End Try
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = BILLNAME
                                                    ' The sign decides the column. Any "-" sends the
                                                    ' amount to cell 4 (debit) and anything else goes to
                                                    ' cell 5 (credit). When "=" appears, only the text
                                                    ' after the first "=" is kept, with the currency
                                                    ' prefix removed. For example "-2000.00" goes to
                                                    ' cell 4 as "2000.00", and "500.00" goes to cell 5
                                                    ' unchanged.
                                                    If reference.Contains("-") Then
                                                        If reference.Contains("=") Then
                                                            Dim ledgerAmount As String()
                                                            ledgerAmount = reference.Split("=")

                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledgerAmount(1).Replace("-₹ ", "")
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = reference.Replace("-", "")
                                                        End If
                                                    Else
                                                        If reference.Contains("=") Then
                                                            Dim ledgerAmount As String()
                                                            ledgerAmount = reference.Split("=")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledgerAmount(1).Replace(" ₹ ", "")
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = reference
                                                        End If
                                                    End If
                                                Else

                                                    ' Each further allocation of the first employee gets
                                                    ' a new row that repeats the voucher date, type and
                                                    ' number.
                                                    DGV_Display.Rows.Add()
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = tt_Narration
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Type
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                                    Try

                                                        BILLNAME = child_LedgerName.SelectSingleNode("PAYHEADNAME").InnerText
                                                        reference = child_LedgerName.SelectSingleNode("AMOUNT").InnerText

                                                    Catch ex As Exception

                                                    End Try
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = BILLNAME
                                                    If reference.Contains("-") Then
                                                        If reference.Contains("=") Then
                                                            Dim ledgerAmount As String()
                                                            ledgerAmount = reference.Split("=")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledgerAmount(1).Replace("-₹ ", "")
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = reference.Replace("-", "")
                                                        End If
                                                    Else
                                                        If reference.Contains("=") Then
                                                            Dim ledgerAmount As String()
                                                            ledgerAmount = reference.Split("=")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledgerAmount(1).Replace(" ₹ ", "")
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = reference
                                                        End If
                                                    End If

                                                End If
                                                itemcount_ledger += 1
                                            Next
                                        Else

                                            Dim ListOfItem_Ledger As System.Xml.XmlNodeList = child.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                            Dim itemcount_ledger As Integer = 0

                                            Dim BILLNAME As String = ""
                                            Dim reference As String = ""

                                            For Each child_LedgerName As XmlNode In ListOfItem_Ledger

                                                Try

                                                    BILLNAME = child_LedgerName.SelectSingleNode("PAYHEADNAME").InnerText
                                                    reference = child_LedgerName.SelectSingleNode("AMOUNT").InnerText

                                                Catch ex As Exception

                                                End Try
                                                ' Later employees first look for a row with the same
                                                ' pay head among this voucher's rows. The first
                                                ' match wins, so a pay head that appears twice for
                                                ' the first employee always adds to its earlier row.
                                                Dim ledgername_present As Boolean = False
                                                Dim row_position As Integer = 0
                                                For i As Integer = row_count To DGV_Display.RowCount - 1
                                                    If DGV_Display.Rows(i).Cells(1).Value = BILLNAME Then
                                                        ledgername_present = True
                                                        row_position = i
                                                        Exit For
                                                    Else
                                                        ledgername_present = False
                                                    End If
                                                Next
                                                ' A match adds the amount to the same side it is
                                                ' signed for, not to the side the row already uses,
                                                ' so one row can end up with both a debit and a
                                                ' credit. For example, an existing credit "30000.00"
                                                ' plus a second employee's "20000.00" gives 50000.
                                                If ledgername_present = True Then
                                                    If reference.Contains("-") Then
                                                        If reference.Contains("=") Then
                                                            Dim ledgerAmount As String()
                                                            ledgerAmount = reference.Split("=")
                                                            ' Running totals are converted to Decimal. An empty
                                                            ' cell counts as 0, and fractional amounts are kept.
                                                            DGV_Display.Rows(row_position).Cells(4).Value = CType(DGV_Display.Rows(row_position).Cells(4).Value, Decimal) + CType(ledgerAmount(1).Replace("-₹ ", ""), Decimal)

                                                        Else
                                                            DGV_Display.Rows(row_position).Cells(4).Value = CType(DGV_Display.Rows(row_position).Cells(4).Value, Decimal) + CType(reference.Replace("-", ""), Decimal)
                                                        End If
                                                    Else
                                                        If reference.Contains("=") Then
                                                            Dim ledgerAmount As String()
                                                            ledgerAmount = reference.Split("=")
                                                            DGV_Display.Rows(row_position).Cells(5).Value = CType(DGV_Display.Rows(row_position).Cells(5).Value, Decimal) + CType(ledgerAmount(1).Replace(" ₹ ", ""), Decimal)
                                                        Else
                                                            DGV_Display.Rows(row_position).Cells(5).Value = CType(DGV_Display.Rows(row_position).Cells(5).Value, Decimal) + CType(reference, Decimal)
                                                        End If
                                                    End If
                                                Else
                                                    ' A pay head not yet seen in this voucher gets a new
                                                    ' row filled the same way as for the first employee.
                                                    DGV_Display.Rows.Add()
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = tt_Narration
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Type
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber

                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = BILLNAME
                                                    If reference.Contains("-") Then
                                                        If reference.Contains("=") Then
                                                            Dim ledgerAmount As String()
                                                            ledgerAmount = reference.Split("=")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ledgerAmount(1).Replace("-₹ ", "")
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = reference.Replace("-", "")
                                                        End If
                                                    Else
                                                        If reference.Contains("=") Then
                                                            Dim ledgerAmount As String()
                                                            ledgerAmount = reference.Split("=")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ledgerAmount(1).Replace(" ₹ ", "")
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = reference
                                                        End If
                                                    End If
                                                End If

                                            Next
                                        End If
                                        ' itemcount counts employees, not allocations, so only the
                                        ' first employee reaches the non-merging branch.
                                        itemcount += 1

                                    Next
                                    ' If this voucher has no "Salary Payable" row
                                    ' (case-insensitive), a balancing row is added. Its credit
                                    ' cell holds debit total minus credit total. For example,
                                    ' debits 50000 and credits 5000 give 45000. A negative result
                                    ' goes to the debit cell as a positive amount; a zero result
                                    ' removes the row.
                                    Dim BillPayableAvailable As Boolean = False

                                    ' The search covers only this voucher's rows and compares
                                    ' names case-insensitively, so "SALARY PAYABLE" also counts as
                                    ' present.
                                    For j As Integer = row_count To DGV_Display.RowCount - 1
                                        If LCase(DGV_Display.Rows(j).Cells(1).Value) = LCase("Salary Payable") Then
                                            BillPayableAvailable = True
                                            Exit For
                                        End If
                                    Next

                                    If Not BillPayableAvailable Then
                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = tt_Narration
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Type
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                        Dim SumOfDebit As Decimal = 0
                                        Dim SumOfCredit As Decimal = 0
                                        ' The range includes the balancing row just added. Its
                                        ' empty cells convert to 0, so they do not change the
                                        ' totals. Any amount text that is not numeric makes CDec
                                        ' throw, which triggers the rollback below.
                                        For deb As Integer = row_count To DGV_Display.RowCount - 1
                                            SumOfDebit += CDec(DGV_Display.Rows(deb).Cells(4).Value)
                                            SumOfCredit += CDec(DGV_Display.Rows(deb).Cells(5).Value)
                                        Next
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = "Salary Payable"

                                        Dim SumOfAmount As Decimal
                                        SumOfAmount = SumOfDebit - SumOfCredit
                                        If SumOfAmount < 0 Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = -SumOfAmount
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = SumOfAmount
                                        End If

                                        If SumOfAmount = 0 Then
                                            DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Every row added since row_count is removed, so a voucher
                                    ' appears either complete or not at all, and the run goes on
                                    ' with the next voucher.
                                    While DGV_Display.RowCount > row_count
                                        DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                    End While
                                    MessageBox.Show("Voucher " & VoucherNumber & " could not be read and was skipped.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End Try
                        End Select
                    Next
                Catch ex As Exception
                    ' Failures outside the per-voucher Try, such as both loads failing or a short
                    ' DATE, jump to alternate. Rows already in the grid are not exported on that
                    ' path.
                    EndProgressBar()
                    GoTo alternate
                End Try
                ' The ODBC ledger lookup runs only when the Parent or PrimaryGroup column is
                ' wanted. Any failure in it is swallowed, and the grid keeps those cells empty.
                If Chk_Trans_Parent.Checked = True Or Chk_Trans_PriGrp.Checked = True Then
                    Try
                        Dim SourceConnection As New OdbcConnection()

                        Dim dt As New System.Data.DataTable()
                        Try
                            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the
                            ' data source name is chosen to match. With any other size the default
                            ' connection stays unconfigured, and Open throws into the catch below.
                            If IntPtr.Size = 4 Then

                                SourceConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            ElseIf IntPtr.Size = 8 Then
                                SourceConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            End If
                        Catch ex As Exception

                        End Try
                        Dim SQL_StockItems As String = ""
                        ' One row per ledger, where column 0 is the name, 1 is its parent and 2 is
                        ' its primary group. These map to grid cells 8 and 9.
                        SQL_StockItems = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                        SourceConnection.Open()
                        Try
                            Dim dataAdapter As New OdbcDataAdapter(SQL_StockItems, SourceConnection)
                            dataAdapter.Fill(dt)
                        Finally
                            SourceConnection.Close()
                        End Try

                        ' Each ledger is compared with every grid row's pay head name
                        ' case-insensitively, so the work grows with ledgers times rows. The added
                        ' Salary Payable rows also match a ledger of that name.
                        For Each row As DataRow In dt.Rows
                            For j As Integer = 0 To DGV_Display.RowCount - 1
                                If LCase(row(0)) = LCase(DGV_Display.Rows(j).Cells(1).Value) Then
                                    DGV_Display.Rows(j).Cells(8).Value = row(1)
                                    DGV_Display.Rows(j).Cells(9).Value = row(2)
                                End If
                            Next
                        Next

                    Catch ex As Exception

                    End Try
                End If
                Try
                    ' Final cleanup of the debit and credit cells. The debit cell loses every "-",
                    ' and then both cells keep only digits and ".", so "₹ 1,250.50" becomes
                    ' "1250.50". Removing characters during the loop is sound because For Each
                    ' walks the original string, and Replace returns a new string.
                    For i As Integer = 0 To DGV_Display.Rows.Count - 1
                        If DGV_Display.Rows(i).Cells(4).Value IsNot Nothing Then
                            DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString().Replace("-", "")

                            Dim result As String = CStr(DGV_Display.Rows(i).Cells(4).Value)
                            If result <> Nothing Then
                                For Each character As Char In result
                                    Select Case character
                                        Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                            ' all these are fine, do nothing
                                        Case Else
                                            ' all others need to be removed
                                            result = result.Replace(CStr(character), String.Empty)
                                    End Select
                                Next
                            End If


                            ' The cleaned value is stored as text. The sheet's number formatting
                            ' comes later from the Comma style applied to columns E and F.
                            DGV_Display.Rows(i).Cells(4).Value = CType(result, String)
                        End If
                        If DGV_Display.Rows(i).Cells(5).Value IsNot Nothing Then
                            Dim result As String = CStr(DGV_Display.Rows(i).Cells(5).Value)

                            If result <> Nothing Then
                                For Each character As Char In result
                                    Select Case character
                                        Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                            ' all these are fine, do nothing
                                        Case Else
                                            ' all others need to be removed
                                            result = result.Replace(CStr(character), String.Empty)
                                    End Select
                                Next
                            End If

                            DGV_Display.Rows(i).Cells(5).Value = CType(result, String)
                        End If
                    Next
                Catch ex As Exception

                End Try
                DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' GFName selects the sheet name through ListOfSheetNames and is also read by the
                ' sheet-name steps in both branches below.
                GFName = "Payroll_Transactions"
                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try


                ' These fields describe this run for TCAAT_AddTo_Table. Each Excel property read
                ' is guarded because it throws when no workbook or sheet is active.
                ALgReActualFuncName = "Payroll_Transactions"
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
                ALgReintFld = "Payroll-Transactions"
                TCAAT_AddTo_Table(1)


                ' An empty grid still gets a named sheet through alternate, so the "No Records
                ' Found" step later has a sheet to write to.
                If DGV_Display.RowCount = 0 Then
                    GoTo alternate
                Else
                    ' The first argument of Worksheets.Add is Before and the second is After.
                    ' Leaving the first empty inserts the new sheet right after the active one,
                    ' and the new sheet becomes active.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim GfName1 As String = GFName
                    Try
                        ' The name is "Vch_" plus the ListOfSheetNames result. Excel rejects
                        ' duplicate or invalid sheet names, and the empty catch then leaves the
                        ' default name in place.
                        Dim SheetName = ListOfSheetNames(GfName1)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SheetName
                    Catch ex As Exception

                    End Try

                    GoTo ExportData
                End If
alternate:
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GfName2 As String = GFName
                Try
                    Dim SheetName = ListOfSheetNames(GfName2)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Vch_" & SheetName
                Catch ex As Exception

                End Try
                ' The empty path skips header writing and the paste, and joins the shared steps at
                ' FinishSheet.
                GoTo FinishSheet
ExportData:
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Grid column i goes to sheet column i + 1, so grid cell 0 is column A and cells 4
                ' and 5 become columns E and F.
                For i As Integer = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString

                Next
                Dim pname As Object = Globals.ThisAddIn.Application.ActiveSheet
                pname.Range("A1").EntireRow.Font.Bold = True


                ' The rows are copied as Unicode tab-separated text without headers and pasted
                ' starting at A2. The end row is RowCount + 1 because row 1 holds the headers, so
                ' 25 grid rows end at row 26. The clipboard is cleared afterwards.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim s As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)

                pname.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1).Select()
                pname.Paste()

                Clipboard.Clear()
                pname = Nothing
                ReleaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
                ' The tab colour index 33 marks sheets produced by this report.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim j1 As Integer
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' text does not make a column extremely wide.
                For j1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1).entirecolumn().select()

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1).entirecolumn().WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j1 + 1).select()
                Next
                ' Columns A, D, E and F are right-aligned. Column A's setting replaces the left
                ' alignment applied above. Failures are ignored so the rest of the formatting
                ' still runs.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()


                Catch ex As Exception

                End Try
FinishSheet:
                ' Both the populated and the empty path run everything from here, so each step
                ' must tolerate a sheet that has no data rows.
                FreezeHeaderRow()

                Try
                    ' Columns E and F hold the debit and credit amounts, so the Comma style
                    ' formats only the money columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' The columns are scanned from 15 down to 1, so deleting a column never shifts
                    ' a column that has not yet been checked. Each optional header is deleted when
                    ' its checkbox is cleared. Screen updating is turned off here and turned back
                    ' on near the end.
                    For iColumn As Integer = 15 To 1 Step -1
                        If Chk_Trans_PriGrp.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iColumn).Value = "PrimaryGroup" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn).Select()
                                Globals.ThisAddIn.Application.Selection.Delete
                            End If
                        End If
                        If Chk_Trans_Parent.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iColumn).Value = "Parent" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn).Select()
                                Globals.ThisAddIn.Application.Selection.Delete
                            End If
                        End If
                        If Chk_Narration.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iColumn).Value = "Narration" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn).Select()
                                Globals.ThisAddIn.Application.Selection.Delete
                            End If
                        End If
                        If Chk_PartyLedgerName.Checked = False Then
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iColumn).Value = "PartyLedgerName" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn).Select()
                                Globals.ThisAddIn.Application.Selection.Delete
                            End If
                        End If
                    Next iColumn
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                EndProgressBar()

                Try
                    ' Removes the temporary XML written by the fallback parse, so a later run
                    ' cannot load a stale file.
                    If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter with no arguments on A1 toggles the filter on the header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' With trendlines, alerts are suppressed and the workbook is saved before the data
                ' rows are sorted. DisplayAlerts is turned back on near the end of the method.
                If Chk_Trendlines.Checked = True Then
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Dim sourceSheet As String = Nothing

                    sourceSheet = Globals.ThisAddIn.Application.ActiveSheet.Name

                    Dim lastRow As Integer = 0

                    ' UsedRange.Rows.Count matches the last row only because the used range starts
                    ' at row 1, which the header row ensures.
                    lastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim sr1 As String = ""
                    sr1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                    ' UsedRange.Address has the form "$A$1:$J$26", and only the last cell reference
                    ' is kept. The range text built below requires sr2 to end up as that last column
                    ' reference without its row.
                    Dim sr As String() = sr1.Split(":")
                    Dim sr2 As String = ""
                    sr2 = sr(sr.Length - 1)
                    sr2 = REMOVEALPHA(sr2)

                    Try


                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & sr2 & lastRow & "").Select

                        ' Old sort fields are cleared first, because Add appends keys and keys
                        ' from an earlier sort would otherwise still apply.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sourceSheet & "").Sort.SortFields.Clear()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sourceSheet & "").Sort.SortFields.Add(
                                 Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & lastRow & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                        ' Column B is added first, so it is the primary key and column A breaks
                        ' ties. Rows are grouped by pay head, then ordered by date within each
                        ' group.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sourceSheet & "").Sort.SortFields.Add(
                                            Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & lastRow & ""), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sourceSheet & "").Sort
                            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & sr2 & lastRow & ""))
                            .Header = XlYesNoGuess.xlGuess
                            .MatchCase = False
                            .Orientation = Constants.xlBoth
                            .SortMethod = XlSortMethod.xlPinYin
                            .Apply()
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                    Catch ex As Exception

                    End Try

                End If
                Try
                    ' TL_DeleteColumn runs whether or not trendlines are requested.
                    ' TCAAT_TrendlineStatus is set to the string "True" before the trendline
                    ' steps.
                    TL_DeleteColumn()

                    TCAAT_TrendlineStatus = Nothing
                    TCAAT_TrendlineStatus = "True"

                    If Chk_Trendlines.Checked = True Then
                        Try
                            DB_TrendLines()

                            TrendLine_SheetName = Nothing
                            TrendLine_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                            ' The flags are compared as strings, so only the exact text "True"
                            ' adds the Parent and PrimaryGroup data.
                            If DB_Trendline_ParentStatus = "True" Or DB_Trendline_PrimaryGroupStatus = "True" Then
                                Add_ParentAndPrimaryGroup()
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                Catch ex As Exception

                End Try
                Try
                    ' A sheet whose row 2 is empty in the first five columns is treated as having
                    ' no records. Every cell is cleared and only the message is left, which also
                    ' covers the sheet created on the alternate path.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                 Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"


                        Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit()
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Closing the form does not end this method, so the Excel flags below are still
                ' restored afterwards.
                Me.Close()

                ' On the early exits only ScreenUpdating was restored, and DisplayAlerts was only
                ' turned off in the trendline branch.
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' With trendlines the method ends here, so Del_EmpCol runs only for runs without
                ' trendlines.
                If Chk_Trendlines.Checked = True Then
                    Exit Sub
                End If
                Del_EmpCol()
            End If

        End If

    End Sub
End Class
