' Pulls all vouchers in the chosen date range from Tally through its XML request interface,
' flattens each voucher into one grid row per ledger or pay-head line, and copies the grid into a
' new Excel worksheet. TransactionsSummary builds the export envelope from the two date pickers
' and stores it in RequestXML just before the argument-free call to Response_TallyRequest. It then
' cleans the reply text and loads it as XML. Payroll vouchers are read from employee pay-head
' allocations, merged by pay head and balanced with a Salary Payable row. Other vouchers take
' their ledger, all-ledger and inventory accounting entries in order. DGV_Display holds the rows
' between phases, and tabname and Deleted_ShtName receive the new sheet's name for other members
' of the form.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.IO

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole export: request, clean, parse, fill DGV_Display, tidy the amounts, then write
    ''' and format a new sheet. Nothing in this method clears DGV_Display first, so rows already in
    ''' the grid stay and are pasted along with the new ones. Excel alerts and screen updating are
    ''' switched off at the start. Only the connection-failure path and the outermost Catch turn
    ''' screen updating back on. DisplayAlerts is turned back on only in that outermost Catch.
    ''' </summary>
    Private Sub TransactionsSummary()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' STartProgressBar and EndProgressBar bracket each phase. The bar is closed after the
        ' request and opened again for parsing and sheet output.
        Call STartProgressBar()
        Try
            Dim Temp As String = Nothing
            ' RequestXML is cleared and then rebuilt before Response_TallyRequest is called. That
            ' call takes no argument, so the request has to be in place first.
            RequestXML = Nothing
            ' The envelope asks for a Voucher collection, fetching party, date, ledger entries,
            ' narration and similar fields between the two picker dates. Each date is written as
            ' day/month/year with no zero padding and is wrapped in double quotes inside its
            ' element. For example, day 5 of month 3 gives "5/3/" followed by the year.
            Try
                ''EXPORT A VOUCHER 
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC>" &
                "<STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                 "<SVFROMDATE TYPE=""Date"">""" & CStr(Dtp_StartDate.Value.Day) & "/" & CStr(Dtp_StartDate.Value.Month) & "/" & CStr(Dtp_StartDate.Value.Year) & """</SVFROMDATE>" &
                 "<SVTODATE TYPE=""Date"">""" & CStr(Dtp_EndDate.Value.Day) & "/" & CStr(Dtp_EndDate.Value.Month) & "/" & CStr(Dtp_EndDate.Value.Year) & """</SVTODATE>" &
                 "</STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE>" &
                 "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY,ISOPTIONAL</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                Temp = Nothing
                ' Any exception raised while the request is built or sent goes to the Catch below.
                ' That Catch reports a connection error and leaves the method.
                Temp = Response_TallyRequest()
                Try
                    ' Every "?" is removed from the reply, including any that belong inside names
                    ' or narrations. If the reply is Nothing, Replace throws and the empty Catch
                    ' passes control on, so the Nothing check further down ends the method.
                    Temp = Temp.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' HttpReplace runs here and again just after this block. A failure in either
                    ' call is ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On a failed request the bar is closed, the message is shown and screen updating
                ' is restored before the method returns. DisplayAlerts stays off on this path.
                Call EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Call EndProgressBar()

            Call STartProgressBar()

            ' In VB, comparing a String to Nothing with = is also True for an empty string, so an
            ' empty reply ends the method here as well. The progress bar is closed first, and
            ' screen updating and alerts are left as they were set at the top.
            If Temp = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = Temp
                ' Encoded line breaks and &quot; are removed before parsing, so multi-line
                ' narrations come out as one line and quote marks disappear from every text value.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, replacement)
                Temp = result
            Catch ex As Exception

            End Try
            Try
                ' A raw U+0005 character is not allowed in XML 1.0 text. Each one becomes a space
                ' so that the string load below does not reject the document for it.
                Temp = Temp.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim Doc As New XmlDocument
                Try
                    ' The cleaned string is parsed first. If that fails, GetNewXMLFile is given
                    ' the text, and the document is read from test_Db.XML under
                    ' pfFolderPath\PRISAREX\T_CAAT instead. That file is deleted near the end of
                    ' the method. If this second load also fails, the outer Catch reports a Tally
                    ' data reading error.
                    Doc.Load(New StringReader(Temp))
                Catch ex As Exception
                    GetNewXMLFile(Temp)
                    Doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The XPath is absolute, so only VOUCHER elements sitting directly under
                ' ENVELOPE/BODY/DATA/COLLECTION are read. An empty list adds no rows, and if the
                ' grid started empty the "No Records Found" sheet is produced.
                Dim List As XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                For Each node As XmlNode In List
                    Dim Vch_Date As String = ""
                    Dim Vch_TypeName As String = ""
                    Dim Vch_No As String = ""
                    Dim TransDate As String = Nothing
                    ' The three reads share one Try, so the first missing element skips the rest.
                    ' A missing DATE leaves type and number empty, and a missing VOUCHERTYPENAME
                    ' leaves the number empty. A voucher with an empty type is then handled by the
                    ' non-payroll branch.
                    Try
                        Vch_Date = node.SelectSingleNode("DATE").InnerText
                        Vch_TypeName = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' Attendance vouchers are dropped only on an exact, case-sensitive
                            ' match. The payroll test below ignores case.
                            If Vch_TypeName = "Attendance" Then Continue For
                        Catch ex As Exception

                        End Try
                        Vch_No = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' DATE is read as yyyyMMdd: Substring(6,2) is the day, (4,2) the month and
                        ' (0,4) the year. The result is "dd MonthName yyyy". If DATE was missing,
                        ' Vch_Date is "" and this is skipped. A shorter DATE makes Substring throw
                        ' in both branches. The exception then
                        ' leaves the voucher loop through the outer Catch, so no later vouchers
                        ' are listed.
                        If Vch_Date IsNot Nothing AndAlso Vch_Date <> "" Then
                            TransDate = CDate(Vch_Date.Substring(6, 2) & "/" & Vch_Date.Substring(4, 2) & "/" & Vch_Date.Substring(0, 4))
                            TransDate = Vch_Date.Substring(6, 2) & " " & getMonthName(Vch_Date.Substring(4, 2)) & " " & Vch_Date.Substring(0, 4)
                        End If

                    Catch ex As Exception
                        TransDate = Vch_Date.Substring(6, 2) & " " & getMonthName(Vch_Date.Substring(4, 2)) & " " & Vch_Date.Substring(0, 4)
                    End Try

                    Dim NRowsBeg As Integer = DGV_Display.Columns.Count
                    ' Payroll vouchers, matched case-insensitively, are built from pay-head
                    ' allocations instead of ledger entries. In both branches, grid column 0 holds
                    ' the date, 1 the ledger or pay-head name, 2 the voucher type and 3 the
                    ' voucher number. Column 4 gets amounts whose text contains "-", with the sign
                    ' dropped (debits). Column 5 gets all other amounts (credits).
                    If LCase(Vch_TypeName) = LCase("payroll") Then
                        ' NRows is the grid row count before this voucher's rows are added, so
                        ' rows from NRows onward belong to this voucher alone. The pay-head lookup
                        ' and the Salary Payable totals only scan that range.
                        Dim NRows As Integer = DGV_Display.RowCount
                        ' Any exception inside the payroll block, such as CDec failing on a cell's
                        ' text, jumps to the empty Catch at its end. The rest of that voucher,
                        ' including its Salary Payable row, is skipped, but the loop continues
                        ' with the next voucher.
                        Try
                            Try

                                DGV_Display.Refresh()
                                ' Setting ColumnCount to 6 makes sure cells 0 to 5 exist before
                                ' they are written. If the assignment fails, the error is ignored
                                ' and the row is still added.
                                DGV_Display.ColumnCount = 6
                            Catch ex As Exception

                            End Try
                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = TransDate
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_TypeName
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_No


                            ' Employees are walked in document order, and i counts them. Each pay
                            ' head of the first employee gets its own row. Pay heads of later
                            ' employees are merged into those rows by name, or added when new.
                            Dim nodeList_Ledgers As XmlNodeList = node.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                            Dim i As Integer = 0
                            For Each x As XmlNode In nodeList_Ledgers
                                If i = 0 Then
                                    Dim atts As XmlNodeList = x.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim k As Integer = 0
                                    ' LedgerName and Amt live outside the pay-head loop. If
                                    ' PAYHEADNAME or AMOUNT is missing, the read throws and the
                                    ' previous pay head's values remain, so they are written again
                                    ' for this allocation.
                                    Dim LedgerName As String = ""
                                    Dim Amt As String = ""
                                    For Each attr As XmlNode In atts
                                        ' The first pay head fills the row already added for the
                                        ' voucher. Each later pay head of the same employee adds a
                                        ' fresh row carrying the voucher's date, type and number.
                                        If k = 0 Then
                                            Try
                                                LedgerName = attr.SelectSingleNode("PAYHEADNAME").InnerText
                                                Amt = attr.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName
                                            ' AMOUNT text containing "-" goes to column 4 without
                                            ' the sign, so "-1500.00" becomes "1500.00". Text
                                            ' without "-" goes to column 5 unchanged. When the
                                            ' text contains "=", only the part after the first "="
                                            ' is kept, with "-₹ " or " ₹ " removed from it.
                                            If Amt.Contains("-") Then
                                                If Amt.Contains("=") Then
                                                    Dim Data() = Amt.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                                End If
                                            Else
                                                If Amt.Contains("=") Then
                                                    Dim Data() = Amt.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt
                                                End If
                                            End If

                                        Else
                                            Try

                                                DGV_Display.Refresh()
                                                DGV_Display.ColumnCount = 6
                                            Catch ex As Exception

                                            End Try
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = TransDate
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_TypeName
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_No
                                            Try
                                                LedgerName = attr.SelectSingleNode("PAYHEADNAME").InnerText
                                                Amt = attr.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName
                                            If Amt.Contains("-") Then
                                                If Amt.Contains("=") Then
                                                    Dim Data() = Amt.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                                End If
                                            Else
                                                If Amt.Contains("=") Then
                                                    Dim Data() = Amt.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt
                                                End If
                                            End If

                                        End If

                                        k += 1
                                    Next

                                Else

                                    ' Pay heads of the second and later employees are looked up by
                                    ' name among this voucher's rows. A match adds the amount to
                                    ' that row, and no match adds a new row. Each pay head
                                    ' therefore appears once per voucher with the employees'
                                    ' amounts summed.
                                    Dim atts As XmlNodeList = x.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim k As Integer = 0
                                    Dim LedgerName As String = ""
                                    Dim Amt As String = ""
                                    For Each attr As XmlNode In atts

                                        Try
                                            LedgerName = attr.SelectSingleNode("PAYHEADNAME").InnerText
                                            Amt = attr.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try


                                        Dim Ary_Found As Boolean = False
                                        Dim AryPos As Integer = 0
                                        ' The search starts at NRows, so rows of earlier vouchers
                                        ' are never matched. The row added for the voucher always
                                        ' exists, so the range is never empty. Ary_Found is reset
                                        ' on each miss and ends True only after a match.
                                        For l = NRows To (DGV_Display.RowCount - 1)
                                            If DGV_Display.Rows(l).Cells(1).Value = LedgerName Then
                                                Ary_Found = True
                                                AryPos = l
                                                Exit For
                                            Else
                                                Ary_Found = False
                                            End If
                                        Next

                                        If Ary_Found Then
                                            If Amt.Contains("-") Then
                                                If Amt.Contains("=") Then
                                                    Dim Data() = Amt.Split("=")
                                                    ' The sum runs CDec over both the stored cell and
                                                    ' the new amount, so the cell changes from text to a
                                                    ' Decimal. An empty cell counts as 0. For example, a
                                                    ' stored "1500.00" plus a new "-500.00" gives 2000
                                                    ' in column 4. A pay head with a credit that later
                                                    ' gets a negative amount ends up with values in both
                                                    ' columns.
                                                    DGV_Display.Rows(AryPos).Cells(4).Value = CDec(DGV_Display.Rows(AryPos).Cells(4).Value) + CDec(Data(1).Replace("-₹ ", ""))
                                                Else
                                                    DGV_Display.Rows(AryPos).Cells(4).Value = CDec(DGV_Display.Rows(AryPos).Cells(4).Value) + CDec(Amt.Replace("-", ""))
                                                End If
                                            Else
                                                If Amt.Contains("=") Then
                                                    Dim Data() = Amt.Split("=")
                                                    DGV_Display.Rows(AryPos).Cells(5).Value = CDec(DGV_Display.Rows(AryPos).Cells(5).Value) + CDec(Data(1).Replace(" ₹ ", ""))
                                                Else
                                                    DGV_Display.Rows(AryPos).Cells(5).Value = CDec(DGV_Display.Rows(AryPos).Cells(5).Value) + CDec(Amt)
                                                End If
                                            End If

                                        Else

                                            Try

                                                DGV_Display.Refresh()
                                                DGV_Display.ColumnCount = 6
                                            Catch ex As Exception

                                            End Try
                                            ' An unmatched pay head from a later employee gets its
                                            ' own row, which later employees can then add to by
                                            ' name.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = TransDate
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_TypeName
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_No

                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName
                                            If Amt.Contains("-") Then
                                                If Amt.Contains("=") Then
                                                    Dim Data() = Amt.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                                End If
                                            Else
                                                If Amt.Contains("=") Then
                                                    Dim Data() = Amt.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt
                                                End If
                                            End If


                                        End If

                                    Next

                                End If
                                i += 1

                            Next

                            Dim Salary_Found = False

                            ' If no row in this voucher is already named Salary Payable
                            ' (case-insensitive), a balancing row is added. Its amount is the
                            ' difference between total debits and total credits over this voucher's rows.
                            For l = NRows To (DGV_Display.RowCount - 1)
                                If LCase(DGV_Display.Rows(l).Cells(1).Value) = LCase("Salary Payable") Then
                                    Salary_Found = True
                                    Exit For
                                End If
                            Next

                            If Not Salary_Found Then
                                Try
                                    DGV_Display.Refresh()
                                    DGV_Display.ColumnCount = 6
                                Catch ex As Exception
                                End Try
                                ' The row is added before the totals are taken, so the loop below
                                ' also reads its still-empty cells, and these count as 0.
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = TransDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_TypeName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_No

                                Dim Total_DR As Decimal = 0
                                Dim Total_CR As Decimal = 0
                                ' Only this voucher's rows, from NRows, are summed. For example,
                                ' debits of 50000 and credits of 45000 give 5000, which goes into
                                ' column 5. Credits of 50000 and debits of 45000 give -5000, so
                                ' 5000 goes into column 4.
                                For l = NRows To (DGV_Display.RowCount - 1)
                                    Total_DR += CDec(DGV_Display.Rows(l).Cells(4).Value)
                                    Total_CR += CDec(DGV_Display.Rows(l).Cells(5).Value)
                                Next
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = "Salary Payable"
                                If (Total_DR - Total_CR) < 0 Then
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = (Total_CR - Total_DR)
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = (Total_DR - Total_CR)
                                End If
                                ' A voucher that already balances gets no Salary Payable row. A
                                ' negative difference goes into the debit column as a positive
                                ' amount.
                                If (Total_DR - Total_CR) = 0 Then
                                    DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    Else
                        ' Every other voucher starts with one row holding date, type and number.
                        ' The first entry found, in any of the three lists below, fills in that
                        ' row's name and amount.
                        Try
                            DGV_Display.Refresh()
                            DGV_Display.ColumnCount = 6
                        Catch ex As Exception

                        End Try
                        DGV_Display.Rows.Add()
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = TransDate
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_TypeName
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_No
                        ' The counter i is shared by this loop and the two below and is never
                        ' reset. As a result, only the very first entry across LEDGERENTRIES,
                        ' ALLLEDGERENTRIES and the inventory accounting allocations fills the
                        ' starting row, and every other entry adds a row. With no entries at all,
                        ' the starting row keeps only date, type and number.
                        Dim nodeList_Ledgers As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        Dim i As Integer = 0
                        For Each x As XmlNode In nodeList_Ledgers
                            If i = 0 Then

                                Dim LedgerName As String = ""
                                Dim Amt As String = ""
                                ' Name and amount are declared inside the branch, so a missing
                                ' LEDGERNAME or AMOUNT leaves them empty rather than repeating an
                                ' earlier entry. A missing LEDGERNAME also leaves the amount
                                ' empty, and the empty amount goes to column 5.
                                Try
                                    LedgerName = x.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt = x.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName
                                If Amt.Contains("-") Then
                                    If Amt.Contains("=") Then
                                        Dim Data() = Amt.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                    End If
                                Else
                                    If Amt.Contains("=") Then
                                        Dim Data() = Amt.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt.Replace("-", "")
                                    End If
                                End If
                            Else
                                Try

                                    DGV_Display.Refresh()
                                    DGV_Display.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = TransDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_TypeName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_No

                                Dim LedgerName_1 As String = ""
                                Dim Amt_1 As String = ""
                                Try
                                    LedgerName_1 = x.SelectSingleNode("LEDGERNAME").InnerText
                                    Amt_1 = x.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName_1
                                If Amt_1.Contains("-") Then
                                    If Amt_1.Contains("=") Then
                                        Dim Data() = Amt_1.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt_1.Replace("-", "")
                                    End If
                                Else
                                    If Amt_1.Contains("=") Then
                                        Dim Data() = Amt_1.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt_1.Replace("-", "")
                                    End If
                                End If
                            End If
                            i += 1

                        Next

                        ''Capture Missing Vouchers
                        Try

                            ' ALLLEDGERENTRIES lines are appended after the ledger entries with no
                            ' check against names already listed for this voucher. A failure stops
                            ' only this list.
                            Dim nodeList_AllLedgers As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each x As XmlNode In nodeList_AllLedgers

                                If i = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        LedgerName = x.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = x.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim Data() = Amt.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim Data() = Amt.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt.Replace("-", "")
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_Display.Refresh()
                                        DGV_Display.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = TransDate
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_TypeName
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_No

                                    Dim LedgerName_1 As String = ""
                                    Dim Amt_1 As String = ""
                                    Try
                                        LedgerName_1 = x.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt_1 = x.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName_1
                                    If Amt_1.Contains("-") Then
                                        If Amt_1.Contains("=") Then
                                            Dim Data() = Amt_1.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt_1.Replace("-", "")
                                        End If
                                    Else
                                        If Amt_1.Contains("=") Then
                                            Dim Data() = Amt_1.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt_1.Replace("-", "")
                                        End If
                                    End If
                                End If
                                i += 1

                            Next
                        Catch ex As Exception

                        End Try


                        Try

                            ' Accounting allocations nested under each inventory entry are
                            ' appended last, in the same way. Because each of these two lists has
                            ' its own Try, an error in one does not stop the other.
                            Dim nodeList_IN_Ledgers As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each x As XmlNode In nodeList_IN_Ledgers

                                If i = 0 Then

                                    Dim LedgerName As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        LedgerName = x.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = x.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim Data() = Amt.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim Data() = Amt.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt.Replace("-", "")
                                        End If
                                    End If
                                Else
                                    Try

                                        DGV_Display.Refresh()
                                        DGV_Display.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = TransDate
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_TypeName
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_No

                                    Dim LedgerName_1 As String = ""
                                    Dim Amt_1 As String = ""
                                    Try
                                        LedgerName_1 = x.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt_1 = x.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName_1
                                    If Amt_1.Contains("-") Then
                                        If Amt_1.Contains("=") Then
                                            Dim Data() = Amt_1.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Data(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amt_1.Replace("-", "")
                                        End If
                                    Else
                                        If Amt_1.Contains("=") Then
                                            Dim Data() = Amt_1.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Data(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amt_1.Replace("-", "")
                                        End If
                                    End If
                                End If
                                i += 1
                            Next

                        Catch ex As Exception

                        End Try

                    End If
                Next
            Catch ex As Exception
                ' An exception reaching here ends the whole voucher loop. Rows already added stay
                ' in the grid and are still tidied and written to the sheet below.
                Call EndProgressBar()
                MessageBox.Show("Error in reading Tally data: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            Try
                ' Each amount cell is reduced to digits and "." only. Every other character,
                ' including commas, "₹", spaces and "-", is removed wherever it occurs. For
                ' example, " ₹ 1,500.00" becomes "1500.00". The cells end up holding text,
                ' including those that held Decimal sums. An error stops the pass, and the
                ' remaining rows are left as they were.
                For l = 0 To (DGV_Display.Rows.Count - 1)
                    If DGV_Display.Rows(l).Cells(4).Value IsNot Nothing Then
                        DGV_Display.Rows(l).Cells(4).Value = DGV_Display.Rows(l).Cells(4).Value.ToString().Replace("-", "")
                        Dim a As String = DGV_Display.Rows(l).Cells(4).Value
                        ' For a String, <> Nothing is also False when the string is empty, so
                        ' empty cells skip the scan. The loop walks the original text while a is
                        ' rewritten, and Replace drops every occurrence of the character at once.
                        If a <> Nothing Then

                            For Each c In a
                                Select Case Asc(c)
                                    Case Asc("0") To Asc("9")
                                    Case Asc("."), Asc("0") To Asc("9")
                                    Case Else : a = a.Replace(CStr(c), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(l).Cells(4).Value = a
                    End If

                    If DGV_Display.Rows(l).Cells(5).Value IsNot Nothing Then

                        Dim a As String = DGV_Display.Rows(l).Cells(5).Value
                        If a <> Nothing Then

                            For Each c In a
                                Select Case Asc(c)
                                    Case Asc("0") To Asc("9")
                                    Case Asc("."), Asc("0") To Asc("9")
                                    Case Else : a = a.Replace(CStr(c), String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(l).Cells(5).Value = a
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Right alignment here applies to the grid only. The matching sheet columns E and F
            ' are right-aligned further down.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            GFName = "DayBook"
            ' An empty grid still gets a new sheet placed after the active one, with a bold "No
            ' Records Found" in A1. The Exit Sub then skips the formatting, progress-bar close and
            ' temp-file delete below. It runs only if nothing in the Try throws.
            If DGV_Display.RowCount = 0 Then
                ' Worksheets.Add is given only its second argument, After, so the new sheet lands
                ' right after the active sheet and becomes the active sheet that later lines
                ' address.
                Dim new_sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "All_Transactions"
                Try
                    Dim SheetFileName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName

                    Globals.ThisAddIn.Application.Range("A1").Select()

                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Exit Sub
                Catch ex As Exception

                End Try
            Else
                ' The new sheet is named "Vch_" plus what ListOfSheetNames returns for
                ' "All_Transactions". tabname receives that value with "$" appended, and
                ' Deleted_ShtName receives the final sheet name.
                Dim new_sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "All_Transactions"
                Try
                    Dim SheetFileName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    tabname = SheetFileName & "$"

                Catch ex As Exception

                End Try
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 takes each grid column's header text, starting at column A. The pasted
                ' data begins on row 2 beneath it.
                For i As Integer = 0 To (DGV_Display.Columns.Count - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString()
                Next
                Dim columns As New System.Collections.ArrayList
                Try
                    For Each column As DataGridViewColumn In DGV_Display.Columns
                        If column.Tag = "N" Or column.Tag = "c" Or column.Tag = "D" Then
                            columns.Add(column.Index)
                        End If
                    Next
                Catch ex As Exception

                End Try
                Dim ExcelWS = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With ExcelWS
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' GetClipboardContent copies only selected cells, so SelectAll comes first.
                    ' The text goes out without headers and is pasted from A2 down to row
                    ' RowCount+1 in the column ConvertToLetter gives for the column count. With 10
                    ' grid rows, the range ends on row 11. The user's clipboard is overwritten and
                    ' then left empty.
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    Dim TempClipboardData As DataObject = DGV_Display.GetClipboardContent()
                    Dim TempClipboardString As String = TryCast(TempClipboardData.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(TempClipboardString, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()

                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(ExcelWS)
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                    .columns.autofit()
                    .UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    .UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    .Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    .Rows(2).Select
                    ' Freezing at row 2 keeps the header row in view while scrolling.
                    .Application.ActiveWindow.FreezePanes = True
                    .cells(1, 1).select
                    .Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True

                    .columns.autofit()
                    ' After autofit, each used column wider than 80 is capped at 80 and set to
                    ' wrap its text, so long narrations do not stretch the sheet.
                    For i = 0 To (.UsedRange.columns.count - 1)
                        .cells(1, i + 1).entirecolumn.select

                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            .cells(1, i + 1).entirecolumn.WrapText = True
                        End If
                        .cells(1, i + 1).select
                    Next

                End With
                Try
                    ' Column A was set to left alignment above. This later step selects the whole
                    ' column and right-aligns it, and that is the setting that remains.
                    With Globals.ThisAddIn.Application.ActiveSheet
                        .Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    End With
                Catch ex As Exception

                End Try
            End If
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Sheet columns E and F hold grid columns 4 and 5, the two amount columns,
                    ' because grid column i is written to sheet column i+1. The Comma style shows
                    ' them as numbers with thousands separators.
                    .Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                End With
            Catch ex As Exception

            End Try
            Try
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Columns("E:F").Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                End With
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Call EndProgressBar()

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' AutoFilter on A1 puts filter buttons on the header row of the block that starts
            ' there.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Try
                ' test_Db.XML is written only by the fallback load. It is removed here whenever it
                ' exists, whichever run created it.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Call EndProgressBar()
            With Globals.ThisAddIn.Application.ActiveSheet
                .Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                .Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                .cells(1, 1).EntireRow.font.bold = True
                .cells(1, 1).select
            End With
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
