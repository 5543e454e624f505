' Sends one XML export request per ledger in Ary_RcptPymtsCashBankLedgers, for vouchers between
' the two date pickers, and collects every voucher of every reply as rows in the grid
' DGV_DisplayExt. Each row holds the date, a ledger or pay head name, the voucher type, the
' voucher number and an amount, placed in column 4 when its text has a minus and in column 5
' otherwise. Payroll vouchers are built from employee pay heads, merged by name across employees
' and balanced with a Salary Payable row, while other vouchers give one row per ledger entry or
' accounting allocation. Only after all ledgers are read is a new worksheet added, filled from the
' grid through the clipboard and formatted, after which rows with a blank column E are deleted and
' then column F is removed. State passes through class fields such as Ledger, RequestXML,
' SheetFileName, Org_SheetName and GFName, and through a test_Db.XML file under pfFolderPath that
' is used when a reply will not parse directly.
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class Frm_LedgerScrutiny_3

    ''' <summary>
    ''' Runs the whole export in one pass, with DGV_DisplayExt as the only store for rows between
    ''' the per-ledger parsing and the sheet output, so nothing is written to the workbook until
    ''' every ledger has been queried. A connection error on any ledger ends the method before a
    ''' sheet exists. Later errors are either swallowed locally or, once the sheet is added, lead on
    ''' to the filter step at the end.
    ''' </summary>
    Private Sub PaymentsCashBankTransactions()
        ' Alerts are turned off so Excel does not prompt during the row and column deletions at
        ' the end. These two settings are set back to True only in the outer Catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' SheetAdded records whether the result sheet exists yet. The outer Catch uses it to
        ' choose between leaving at once and still running the filter step below.
        Dim SheetAdded As Boolean = False

        Try
            StartProgressBar1()
            Dim Result As String = Nothing
            ' RequestXML and the grid are reset so the grid holds only rows for the ledgers of
            ' this run. Rows then accumulate across all ledgers and are not cleared inside the
            ' loop.
            RequestXML = Nothing
            DGV_DisplayExt.DataSource = Nothing
            DGV_DisplayExt.Rows.Clear()
            ' Each entry's ToString is taken as a ledger name, and one request is sent per name.
            ' The shared Ledger field is overwritten on each pass, so after the loop it holds the
            ' last escaped name.
            For Each Entries In Ary_RcptPymtsCashBankLedgers
                Ledger = Entries.ToString
                ' "&" is escaped because the name goes straight into the request XML.
                ' Double quotes are dropped, and "<" and ">" escaped, on both branches.
                ' Apostrophes are dropped only on the first.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("'", "")
                        Ledger = Ledger.Replace("""", "")
                        Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
                    Catch ex As Exception

                    End Try
                Else
                    ' On this branch apostrophes are kept. For example, A<B> becomes A&lt;B&gt;.
                    Ledger = Ledger.Replace("""", "").Replace("<", "&lt;").Replace(">", "&gt;")
                End If
                Try
                    ' The request asks for vouchers of the current ledger between the two date
                    ' pickers. Each date is written as day/month/year from the Value parts, with
                    ' no zero padding, and wrapped in double quotes. The name is likewise placed
                    ' between double quotes inside CHILDOF, which is why double quotes are removed
                    ' from it above. FETCH names ALLLEDGERENTRIES.LIST, PARTYNAME and Narration.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    Result = Nothing
                    ' RequestXML is a class field set on the line above, and Response_TallyRequest
                    ' takes no arguments, so the two must stay in this order. Any exception from
                    ' the call goes to the Catch below and stops the whole run.
                    Result = Response_TallyRequest()
                    Try
                        ' Every question mark is removed from the reply, including those in names
                        ' and narrations. On a Nothing reply Replace throws, and the empty Catch
                        ' leaves Result as Nothing for the check below.
                        Result = Result.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failure while building or sending the request closes the progress bar,
                    ' shows the message and leaves the method. No sheet has been added yet, so
                    ' rows already gathered for earlier ledgers are not written anywhere.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                STartProgressBar()
                ' In Visual Basic a String compared with = Nothing is also True for an empty
                ' string. An empty reply therefore skips only this ledger, and rows already
                ' collected for earlier ledgers stay in the grid.
                If Result = Nothing Then
                    EndProgressBar()
                    Continue For
                End If
                Try
                    Dim input As String = Result
                    ' Encoded line breaks and &quot; are stripped before parsing. Multi-line
                    ' text is joined with nothing between the parts, and double quotes vanish
                    ' from names and narrations.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim Output As String = pattern.Replace(input, "")
                    Result = Output
                Catch ex As Exception
                End Try
                Try
                    ' Character code 5 is replaced by a space before loading, because XmlDocument
                    ' rejects that control character in XML 1.0 text.
                    Result = Result.Replace(Chr(5), " ")
                Catch ex As Exception
                End Try
                Try
                    Dim Source As XmlDocument = New XmlDocument
                    ' With no resolver set, Load does not fetch any external DTD or entity that
                    ' the reply refers to.
                    Source.XmlResolver = Nothing
                    Dim XNodeList1 As XmlNodeList
                    Try
                        ' The reply is parsed from memory first. If that throws, the reply is
                        ' passed to GetNewXMLFile and the document is loaded from test_Db.XML
                        ' under pfFolderPath, a file that is deleted after a successful export. If
                        ' this second load also fails, the Catch around the voucher loop skips all
                        ' vouchers of this ledger.
                        Source.Load(New StringReader(Result))
                    Catch ex As Exception
                        GetNewXMLFile(Result)
                        Source.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' Only VOUCHER elements directly under ENVELOPE/BODY/DATA/COLLECTION are read.
                    ' Each becomes one or more grid rows, and a reply with none adds no rows for
                    ' this ledger.
                    XNodeList1 = Source.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each XNode1 As XmlNode In XNodeList1
                        Dim Date1 As String = ""
                        Dim VoucherType As String = ""
                        Dim VoucherNumber As String = ""
                        Dim DateValue As String = Nothing
                        ' A voucher missing DATE, VOUCHERTYPENAME or VOUCHERNUMBER throws at that
                        ' SelectSingleNode. Fields read before it keep their values, and the rest
                        ' stay empty strings.
                        Try
                            Date1 = XNode1.SelectSingleNode("DATE").InnerText
                            VoucherType = XNode1.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VoucherNumber = XNode1.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            ' DATE is read as eight characters in year, month, day order:
                            ' characters 0 to 3 are the year, 4 and 5 the month, and 6 and 7 the
                            ' day. CDate only tests that these form a valid date. Whether it
                            ' succeeds or fails, DateValue ends as the day, the name getMonthName
                            ' gives for the month, and the year, separated by spaces. A DATE
                            ' shorter than eight characters throws again in the Catch, which ends
                            ' the vouchers of this ledger.
                            If Not Date1 Is Nothing AndAlso Date1 <> "" Then
                                DateValue = CDate(Date1.Substring(6, 2) + "/" + Date1.Substring(4, 2) + "/" + Date1.Substring(0, 4))
                                DateValue = Date1.Substring(6, 2) + " " + getMonthName(Date1.Substring(4, 2)) + " " + Date1.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            DateValue = Date1.Substring(6, 2) + " " + getMonthName(Date1.Substring(4, 2)) + " " + Date1.Substring(0, 4)
                        End Try
                        ' A voucher whose type name is payroll, in any letter case, is laid out
                        ' from its employee pay heads. Every other type is laid out from its
                        ' ledger entry lists in the Else branch.
                        If LCase(VoucherType) = LCase("payroll") Then
                            ' RowsCount is the grid row count before this voucher, so indexes from
                            ' RowsCount to RowCount - 1 are exactly this voucher's rows. The merge
                            ' search and the Salary Payable totals below are limited to that
                            ' range.
                            Dim RowsCount As Integer = DGV_DisplayExt.RowCount

                            Try
                                Try
                                    DGV_DisplayExt.Refresh()
                                    ' Setting ColumnCount to 6 makes the grid have cells 0 to 5
                                    ' before a row is added. The same Refresh and ColumnCount step
                                    ' comes before each Rows.Add in this method.
                                    DGV_DisplayExt.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                ' One row is added up front for the voucher, and the first pay
                                ' head of the first employee fills its ledger and amount cells. A
                                ' voucher with no employee entries therefore keeps this row with
                                ' only the date, type and number.
                                DGV_DisplayExt.Rows.Add()
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateValue
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                ' Employee entries are read in document order. Each pay head of
                                ' the first employee gets a row of its own. Pay heads of later
                                ' employees are merged into a row of this voucher that already has
                                ' the same name, or added as new rows.
                                Dim xnodeList As XmlNodeList = XNode1.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim count As Integer = 0
                                For Each x As XmlNode In xnodeList

                                    If count = 0 Then
                                        Dim PayHeadNodes As XmlNodeList = x.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim count1 As Integer = 0
                                        Dim LedgerEntry As String = ""
                                        Dim AmountEntry As String = ""
                                        For Each x1 As XmlNode In PayHeadNodes

                                            ' count1 = 0 marks the first pay head, which writes
                                            ' into the row added before the employee loop. Every
                                            ' later pay head of this employee adds its own row,
                                            ' even when its name repeats.
                                            If count1 = 0 Then
                                                Try
                                                    ' LedgerEntry and AmountEntry are declared outside
                                                    ' the pay head loop. A value that is not found
                                                    ' therefore keeps the one from the previous pay head
                                                    ' of this employee, or stays empty for the first pay
                                                    ' head.
                                                    LedgerEntry = x1.SelectSingleNode("PAYHEADNAME").InnerText
                                                    AmountEntry = x1.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry ' Ledgername

                                                ' The amount cell is chosen by the sign in the text:
                                                ' with a minus the amount goes to column 4 without
                                                ' the minus, and otherwise to column 5 as read. When
                                                ' the text has an equals sign, only the part after
                                                ' the first one is kept, with -₹ followed by a
                                                ' space, or ₹ with a space on each side, removed.
                                                ' For example, X=-₹ 500.00 puts 500.00 in column 4.
                                                ' The same rule recurs at each amount below.
                                                If AmountEntry.Contains("-") Then
                                                    If AmountEntry.Contains("=") Then
                                                        Dim Splits1() As String = AmountEntry.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                                    Else
                                                        ' Replace removes every minus, not only a leading
                                                        ' one, so -1200.50 becomes 1200.50.
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry.Replace("-", "")
                                                    End If
                                                Else
                                                    If AmountEntry.Contains("=") Then
                                                        Dim Splits1() As String = AmountEntry.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry
                                                    End If
                                                End If
                                            Else
                                                Try
                                                    DGV_DisplayExt.Refresh()
                                                    DGV_DisplayExt.ColumnCount = 6
                                                Catch ex As Exception

                                                End Try
                                                ' Each further pay head of the first employee starts
                                                ' a new row with the voucher's date, type and number
                                                ' before its name and amount are filled in.
                                                DGV_DisplayExt.Rows.Add()
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateValue
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                                Try
                                                    LedgerEntry = x1.SelectSingleNode("PAYHEADNAME").InnerText
                                                    AmountEntry = x1.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry ' Ledgername

                                                If AmountEntry.Contains("-") Then
                                                    If AmountEntry.Contains("=") Then
                                                        Dim Splits1() As String = AmountEntry.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry.Replace("-", "")
                                                    End If
                                                Else
                                                    If AmountEntry.Contains("=") Then
                                                        Dim Splits1() As String = AmountEntry.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry
                                                    End If
                                                End If

                                            End If
                                            count1 += 1
                                        Next

                                    Else
                                        ' For later employees, each pay head is looked up by name
                                        ' among this voucher's rows and added onto the first
                                        ' match. A pay head shared by several employees therefore
                                        ' ends up as one total row.
                                        Dim PayHeadNodes As XmlNodeList = x.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim count1 As Integer = 0
                                        Dim LedgerEntry As String = ""
                                        Dim AmountEntry As String = ""
                                        For Each x1 As XmlNode In PayHeadNodes
                                            ' Values that are not found carry over from this
                                            ' employee's previous pay head, as in the
                                            ' first-employee branch.
                                            Try
                                                LedgerEntry = x1.SelectSingleNode("PAYHEADNAME").InnerText
                                                AmountEntry = x1.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            Dim IsSame As Boolean = False
                                            Dim row_Number As Integer = 0

                                            ' The search runs from RowsCount to the current last
                                            ' row and stops at the first row whose column 1 equals
                                            ' the pay head name. IsSame is reset to False on each
                                            ' miss, so it is True only after a hit.
                                            For i As Integer = RowsCount To DGV_DisplayExt.RowCount - 1

                                                If DGV_DisplayExt.Rows(i).Cells(1).Value = LedgerEntry Then
                                                    IsSame = True
                                                    row_Number = i
                                                    Exit For

                                                Else
                                                    IsSame = False

                                                End If

                                            Next

                                            If IsSame = True Then

                                                ' Merging converts both sides with CDec, which
                                                ' keeps the paise and stores a Decimal. For example,
                                                ' "1200.50" plus "300.25" gives 1500.75. A cell never
                                                ' set reads as 0. An empty-string cell or text CDec
                                                ' cannot read throws.
                                                ' The Try around this payroll voucher catches that,
                                                ' and the rest of the voucher, including its Salary
                                                ' Payable row, is skipped.
                                                If AmountEntry.Contains("-") Then
                                                    If AmountEntry.Contains("=") Then
                                                        Dim Splits1() As String = AmountEntry.Split("=")
                                                        DGV_DisplayExt.Rows(row_Number).Cells(4).Value = CDec(DGV_DisplayExt.Rows(row_Number).Cells(4).Value) + CDec(Splits1(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_DisplayExt.Rows(row_Number).Cells(4).Value = CDec(DGV_DisplayExt.Rows(row_Number).Cells(4).Value) + CDec(AmountEntry.Replace("-", ""))
                                                    End If
                                                Else
                                                    If AmountEntry.Contains("=") Then
                                                        Dim Splits1() As String = AmountEntry.Split("=")
                                                        DGV_DisplayExt.Rows(row_Number).Cells(5).Value = CDec(DGV_DisplayExt.Rows(row_Number).Cells(5).Value) + CDec(Splits1(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_DisplayExt.Rows(row_Number).Cells(5).Value = CDec(DGV_DisplayExt.Rows(row_Number).Cells(5).Value) + CDec(AmountEntry)
                                                    End If
                                                End If

                                            Else
                                                Try
                                                    DGV_DisplayExt.Refresh()
                                                    DGV_DisplayExt.ColumnCount = 6
                                                Catch ex As Exception

                                                End Try
                                                ' No row of this voucher has this name yet, so a new
                                                ' row is added and filled from this pay head alone.
                                                DGV_DisplayExt.Rows.Add()
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateValue
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry ' Ledgername

                                                If AmountEntry.Contains("-") Then
                                                    If AmountEntry.Contains("=") Then
                                                        Dim Splits1() As String = AmountEntry.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry.Replace("-", "")
                                                    End If
                                                Else
                                                    If AmountEntry.Contains("=") Then
                                                        Dim Splits1() As String = AmountEntry.Split("=")
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry
                                                    End If
                                                End If

                                            End If
                                        Next

                                    End If
                                    count = count + 1
                                Next
                                ' After all employees, the voucher's rows are scanned for a ledger
                                ' named Salary Payable in any letter case. If the pay heads
                                ' already produced one, no balancing row is added.
                                Dim IsSame1 As Boolean = False
                                For i As Integer = RowsCount To DGV_DisplayExt.RowCount - 1
                                    If LCase(DGV_DisplayExt.Rows(i).Cells(1).Value) = LCase("Salary Payable") Then
                                        IsSame1 = True
                                        Exit For
                                    End If
                                Next

                                If Not IsSame1 Then
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    ' The balancing row is added before summing. Its amount cells
                                    ' are still unset, so CDec reads them as 0 and they do not
                                    ' change the totals.
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateValue
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                    ' Debit sums column 4 and Credit sums column 5 over this
                                    ' voucher's rows. For example, column 5 values 1000 and 500
                                    ' with 200 in column 4 give Debit 200 and Credit 1500. Debit -
                                    ' Credit is then -1300, so the Salary Payable row gets 1300 in
                                    ' column 4.
                                    Dim Debit As Decimal = 0.0
                                    Dim Credit As Decimal = 0.0
                                    For i As Integer = RowsCount To DGV_DisplayExt.RowCount - 1
                                        Debit += CDec(DGV_DisplayExt.Rows(i).Cells(4).Value)
                                        Credit += CDec(DGV_DisplayExt.Rows(i).Cells(5).Value)
                                    Next

                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' The difference goes to column 5, or to column 4 as a
                                    ' positive amount when it is negative, and a zero difference
                                    ' removes the row again. Because the final sheet keeps only
                                    ' rows with a column 4 amount, a column 5 line is removed by
                                    ' the last filter step.
                                    If Debit - Credit < 0 Then
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Credit - Debit
                                    Else
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Debit - Credit
                                    End If
                                    If Debit - Credit = 0 Then
                                        DGV_DisplayExt.Rows.RemoveAt(DGV_DisplayExt.RowCount - 1)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Else
                            Try
                                DGV_DisplayExt.Refresh()
                                DGV_DisplayExt.ColumnCount = 6
                            Catch ex As Exception

                            End Try
                            ' A non-payroll voucher gets one row per entry, taken in turn from
                            ' three lists, with no merging by name. This first row is filled by
                            ' whichever entry comes first across those lists. If all three lists
                            ' are empty, the row keeps only the date, type and number.
                            DGV_DisplayExt.Rows.Add()
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateValue
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                            ' LEDGERENTRIES.LIST entries come first. count starts at 0 here and
                            ' carries on through the next two lists, so only one entry in the
                            ' whole voucher writes into the pre-added row.
                            Dim xnodeList As XmlNodeList = XNode1.SelectNodes("LEDGERENTRIES.LIST")
                            Dim count As Integer = 0
                            For Each x As XmlNode In xnodeList

                                If count = 0 Then
                                    Dim LedgerEntry As String = ""
                                    Dim AmountEntry As String = ""
                                    Try
                                        ' A missing LEDGERNAME or AMOUNT leaves the empty string
                                        ' set just above, which gives a row with a blank name or
                                        ' no amount.
                                        LedgerEntry = x.SelectSingleNode("LEDGERNAME").InnerText
                                        AmountEntry = x.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry ' Ledgername

                                    If AmountEntry.Contains("-") Then
                                        If AmountEntry.Contains("=") Then
                                            Dim Splits1() As String = AmountEntry.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry.Replace("-", "")
                                        End If
                                    Else
                                        If AmountEntry.Contains("=") Then
                                            Dim Splits1() As String = AmountEntry.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry
                                        End If
                                    End If

                                Else
                                    Try
                                        DGV_DisplayExt.Refresh()
                                        DGV_DisplayExt.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows.Add()
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateValue
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber
                                    Dim LedgerEntry1 As String = ""
                                    Dim AmountEntry1 As String = ""
                                    Try
                                        LedgerEntry1 = x.SelectSingleNode("LEDGERNAME").InnerText
                                        AmountEntry1 = x.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry1 ' Ledgername

                                    If AmountEntry1.Contains("-") Then
                                        If AmountEntry1.Contains("=") Then
                                            Dim Splits1() As String = AmountEntry1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry1.Replace("-", "")
                                        End If
                                    Else
                                        If AmountEntry1.Contains("=") Then
                                            Dim Splits1() As String = AmountEntry1.Split("=")
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry1
                                        End If
                                    End If
                                End If
                                count = count + 1
                            Next

                            ' ALLLEDGERENTRIES.LIST entries follow, using the same count, so when
                            ' LEDGERENTRIES.LIST was empty the first of these fills the pre-added
                            ' row. An exception in this list is caught here, so the inventory
                            ' allocations below are still read.
                            Try
                                Dim XNodeList2 As XmlNodeList
                                XNodeList2 = XNode1.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each XNodeMinor As XmlNode In XNodeList2
                                    If count = 0 Then
                                        Dim LedgerEntry As String = ""
                                        Dim AmountEntry As String = ""
                                        Try
                                            LedgerEntry = XNodeMinor.SelectSingleNode("LEDGERNAME").InnerText
                                            AmountEntry = XNodeMinor.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry ' Ledgername

                                        If AmountEntry.Contains("-") Then
                                            If AmountEntry.Contains("=") Then
                                                Dim Splits1() As String = AmountEntry.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry.Replace("-", "")
                                            End If
                                        Else
                                            If AmountEntry.Contains("=") Then
                                                Dim Splits1() As String = AmountEntry.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateValue
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                        Dim LedgerEntry As String = ""
                                        Dim AmountEntry As String = ""

                                        Try
                                            LedgerEntry = XNodeMinor.SelectSingleNode("LEDGERNAME").InnerText
                                            AmountEntry = XNodeMinor.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry ' Ledgername
                                        If AmountEntry.Contains("-") Then
                                            If AmountEntry.Contains("=") Then
                                                Dim Splits1() As String = AmountEntry.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry.Replace("-", "")
                                            End If
                                        Else
                                            If AmountEntry.Contains("=") Then
                                                Dim Splits1() As String = AmountEntry.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry
                                            End If
                                        End If
                                    End If
                                    count = count + 1
                                Next
                            Catch ex As Exception

                            End Try

                            Try
                                Dim XNodeList2 As XmlNodeList
                                ' Accounting allocations nested under inventory entries are the
                                ' third source of rows, again continuing the shared count.
                                XNodeList2 = XNode1.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each XNodeMinor As XmlNode In XNodeList2
                                    If count = 0 Then
                                        Dim LedgerEntry As String = ""
                                        Dim AmountEntry As String = ""
                                        Try
                                            LedgerEntry = XNodeMinor.SelectSingleNode("LEDGERNAME").InnerText
                                            AmountEntry = XNodeMinor.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry ' Ledgername

                                        If AmountEntry.Contains("-") Then
                                            If AmountEntry.Contains("=") Then
                                                Dim Splits1() As String = AmountEntry.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry.Replace("-", "")
                                            End If
                                        Else
                                            If AmountEntry.Contains("=") Then
                                                Dim Splits1() As String = AmountEntry.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_DisplayExt.Refresh()
                                            DGV_DisplayExt.ColumnCount = 6
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows.Add()
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(0).Value = DateValue
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherType
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(3).Value = VoucherNumber

                                        Dim LedgerEntry As String = ""
                                        Dim AmountEntry As String = ""

                                        Try
                                            LedgerEntry = XNodeMinor.SelectSingleNode("LEDGERNAME").InnerText
                                            AmountEntry = XNodeMinor.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerEntry ' Ledgername
                                        If AmountEntry.Contains("-") Then
                                            If AmountEntry.Contains("=") Then
                                                Dim Splits1() As String = AmountEntry.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = Splits1(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmountEntry.Replace("-", "")
                                            End If
                                        Else
                                            If AmountEntry.Contains("=") Then
                                                Dim Splits1() As String = AmountEntry.Split("=")
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = Splits1(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayExt.Rows(DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmountEntry
                                            End If
                                        End If
                                    End If
                                    count = count + 1
                                Next
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' After each ledger, the amount cells of the whole grid, not just this ledger's
                ' rows, are reduced to digits and dots. Rows of earlier ledgers pass through again
                ' unchanged, since they are already in that form. For example, 1,200.50 becomes
                ' 1200.50, and a leftover ₹ sign or minus is dropped.
                Try
                    For count As Integer = 0 To DGV_DisplayExt.Rows.Count - 1
                        ' Check if the cell value is not null
                        If DGV_DisplayExt.Rows(count).Cells(4).Value IsNot Nothing Then
                            ' Remove minus sign from the cell value
                            DGV_DisplayExt.Rows(count).Cells(4).Value = DGV_DisplayExt.Rows(count).Cells(4).Value.ToString().Replace("-", "")
                            Dim cellValue = CStr(DGV_DisplayExt.Rows(count).Cells(4).Value)
                            ' = Nothing is also True for an empty string, so an empty cell skips
                            ' the scan and is written back as an empty string.
                            If Not cellValue = Nothing Then
                                ' Only allow digital numbers
                                For Each c In cellValue

                                    ' For Each walks the string as it was when the loop began, so
                                    ' removing every copy of an invalid character from cellValue
                                    ' does not disturb the walk. A repeated invalid character is
                                    ' just replaced again, with no further effect.
                                    Select Case c
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                            ' Valid character, continue
                                        Case Else
                                            ' Invalid character, remove it
                                            cellValue = cellValue.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(count).Cells(4).Value = cellValue
                        End If

                        If DGV_DisplayExt.Rows(count).Cells(5).Value IsNot Nothing Then
                            ' Column 5 gets no separate minus removal. The character filter below
                            ' drops a minus anyway, because it is not in the allowed list.
                            Dim cellValue = CStr(DGV_DisplayExt.Rows(count).Cells(5).Value)
                            If Not cellValue = Nothing Then
                                ' Only allow digital numbers
                                For Each c In cellValue
                                    Select Case c
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                            ' Valid character, continue
                                        Case Else
                                            ' Invalid character, remove it
                                            cellValue = cellValue.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_DisplayExt.Rows(count).Cells(5).Value = cellValue
                        End If
                    Next

                Catch ex As Exception

                End Try


                DGV_DisplayExt.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_DisplayExt.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                GFName = "PymtCashBankTrans"

            Next

            ' GFName is set again after the loop, so it holds this value even when the ledger list
            ' is empty and the loop never runs.
            GFName = "PymtCashBankTrans"
            ' An empty grid, whether from an empty ledger list or from replies with no vouchers,
            ' still produces a sheet. The sheet is added after the active sheet, renamed with
            ' ListOfSheetNames, cleared and given the single text No Records Found, and the method
            ' then returns without the filter step.
            If DGV_DisplayExt.RowCount = 0 Then
                EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim sheetName As String = "PymtCashBankTrans"

                    Try
                        SheetFileName = ListOfSheetNames(sheetName)
                        ' If ListOfSheetNames or the rename throws, the new sheet keeps the name
                        ' Excel gave it.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception

                    End Try

                    ' Because every cell of the sheet is selected before clearing, the Bold on
                    ' Selection below applies to the whole sheet and not only to A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Exit Sub
            End If

            ' The result sheet is inserted right after the sheet active at this moment and becomes
            ' the active sheet. Every later ActiveSheet call in this method refers to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            SheetAdded = True

            Dim sheetName1 As String = "PymtCashBankTrans"

            Try
                ' ListOfSheetNames supplies the name for PymtCashBankTrans. The name Excel
                ' actually applied is read back into SheetFileName and Org_SheetName.
                SheetFileName = ListOfSheetNames(sheetName1)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Org_SheetName = SheetFileName
            Catch ex As Exception
                ' If naming fails, the current seconds of the clock, 0 to 59, are appended to
                ' whatever SheetFileName holds; for example, a seconds value of 37 appends 37. If
                ' this rename also throws, the outer Catch runs with SheetAdded True.
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
                SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Org_SheetName = SheetFileName
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 gets the grid's header texts, one per column, so sheet columns A to F line up
            ' with grid columns 0 to 5.
            For i As Integer = 0 To DGV_DisplayExt.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_DisplayExt.Columns(i).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The rows reach Excel through the clipboard. With header text excluded, the
                ' selected grid is turned into tab-separated Unicode text, placed on the clipboard
                ' and pasted into the selected range starting at A2. This replaces whatever the
                ' user had on the clipboard, and Clipboard.Clear leaves it empty afterwards.
                DGV_DisplayExt.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_DisplayExt.SelectAll()
                Dim str As String = TryCast(DGV_DisplayExt.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(str, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the column letter ConvertToLetter gives for the
                ' column count, down to row RowCount + 1, which is one below the grid's last row
                ' because of the header. With 40 grid rows, the range ends at row 41.
                .Range("A2:" & ConvertToLetter(DGV_DisplayExt.ColumnCount) & DGV_DisplayExt.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            ' Column A is set to left alignment here, but the block further down runs later and
            ' makes it right-aligned.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column wider than 80 is capped at 80 and set to wrap text, so long names
            ' grow in height instead of width.
            For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
            Next

            ' Columns A, D, E and F are right-aligned in turn, and Cells on the Application refers
            ' to the active sheet. Grid columns 4 and 5 land in sheet columns E and F, which then
            ' get the Comma style below.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception

            End Try
            FreezeHeaderRow()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' The fallback file from the parse step is deleted once the sheet is built. If an
                ' exception stops the method earlier, the file is left in place.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' On an exception, the screen and alert settings are restored. If the result sheet was
            ' not added yet, the progress bar is closed and the method ends; otherwise control
            ' goes on to the filter step with the partly built sheet.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            If Not SheetAdded Then
                EndProgressBar()
                Exit Sub
            End If
        End Try
        ' This runs when the main Try completed or was caught after the new sheet was added,
        ' and acts on whichever sheet is active at that time.
        Try
            ' Add_Filter runs before the row deletion below, and its selection is replaced right
            ' away by A1.
            Add_Filter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try
        Dim LastRow As Integer
        LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRow & "").Select()
            ' Rows 2 to LastRow are selected before the filter so the Delete below acts on
            ' them. With the filter on, Excel removes only the visible rows, which are those
            ' whose column E is blank. Column E holds grid column 4, the amounts that carried
            ' a minus. Credit-only rows, including a Salary Payable balancing credit, and
            ' voucher rows with no amount are dropped. Column F is then deleted and E is
            ' retitled Amount. LastRow from UsedRange.Rows.Count is the real last row only
            ' because the used range starts at the header in row 1.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & LastRow & "").AutoFilter(Field:=5, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' ShowAllData clears the filter criteria so every remaining row shows again before
            ' column F is removed.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try
        ' The progress bar is closed on every path that reaches this line, including the caught
        ' path after the sheet was added.
        EndProgressBar()
    End Sub

End Class
