' Builds a transaction report in the active Excel workbook for each ledger ticked in
' Chk_Grpledger. SingleWorkSheet sends one XML export request per ledger and turns each returned
' voucher into rows of DGV_Display: one row per ledger entry or pay head, with amounts split into
' two columns by sign. It can add each row's parent and primary group over ODBC, then copies the
' grid through the clipboard into a new worksheet and formats it. When Chk_BBOBCB is ticked,
' opening and closing balance rows are pulled over ADODB into a scratch sheet, merged into the
' report and the scratch sheet deleted. EscapeSqlLiteral quotes text placed inside those queries.
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices.Marshal
Imports T_CAAT.ExChangeRates
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole report in one pass, with DGV_Display as the shared working store that every
    ''' checked ledger fills before anything reaches Excel. Most steps sit in Try blocks with empty
    ''' Catch, so a failed step is skipped and the next still runs. Only a failed request, an empty
    ''' reply, an empty grid or a failed balance connection end the method early.
    ''' </summary>
    Private Sub SingleWorkSheet()
        Try
            StartProgressBar1()
            Dim uResponseData As String = Nothing
            RequestXML = Nothing
            ' Cleared once, before the ledger loop, so rows from every checked ledger accumulate
            ' together. The per-ledger passes further down (group lookup, amount cleanup)
            ' therefore rescan all rows gathered so far, not just the current ledger's.
            DGV_Display.Rows.Clear()

            For Each PItem As Object In Chk_Grpledger.CheckedItems

                Ledger = PItem.ToString
                ' Only names that contain an ampersand are altered: the ampersand becomes the
                ' &amp; entity so the name can sit inside the XML request, and single and double
                ' quotes are dropped, so A & B's becomes A &amp; Bs. Names without an ampersand go
                ' through unchanged, quotes included.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("'", "")
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If


                Try
                    ' Asks for the vouchers whose CHILDOF is this ledger, bounded by the two
                    ' period text boxes, with ALLLEDGERENTRIES.LIST, PARTYNAME and Narration
                    ' fetched and XML as the export format. The dates and the ledger name are
                    ' placed between literal double quotes inside their elements. RequestXML is a
                    ' form field assigned immediately before the parameterless
                    ' Response_TallyRequest call.
                    RequestXML = "<ENVELOPE>" & _
                "<HEADER>" & _
                "<VERSION>1</VERSION>" & _
                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                "<TYPE>Collection</TYPE>" & _
                "<ID>Vouchers of Party</ID>" & _
                "</HEADER>" & _
                "<BODY>" & _
                "<DESC>" & _
                "<STATICVARIABLES>" & _
                "<SVFROMDATE TYPE=""Date"">""" & Txt_StartingPeriod.Text & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Txt_EndingPeriod.Text & """</SVTODATE>" & _
                "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                "</STATICVARIABLES>" & _
                "<TDL>" & _
                "<TDLMESSAGE>" & _
                "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                 "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                "<FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH>" & _
                "</COLLECTION>" & _
                "</TDLMESSAGE>" & _
                "</TDL>" & _
                "</DESC>" & _
                "</BODY>" & _
                "</ENVELOPE>"
                    uResponseData = Nothing
                    ' Holds the raw reply for this ledger only; it is reassigned on every pass, so
                    ' after the loop it holds the last ledger's reply.
                    uResponseData = Response_TallyRequest()
                    Try
                        ' Removes every question mark from the reply. If the reply is Nothing,
                        ' Replace throws, the empty Catch swallows it, and the check further down
                        ' ends the method.
                        uResponseData = uResponseData.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' Any exception from building the request or from Response_TallyRequest is
                    ' reported as a connection error and returns from the whole method, so ledgers
                    ' not yet processed are skipped and no worksheet is created.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                STartProgressBar()

                ' In Visual Basic a string compared with = Nothing is also true for an empty
                ' string, so both a null and an empty reply stop the whole method here. There is
                ' no message, and no sheet is built even if earlier ledgers already produced rows.
                If uResponseData = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If
                Try
                    Dim Data1 As String = uResponseData
                    ' Removes encoded CR, LF and &quot; references, so narrations arrive on one
                    ' line and without double quotes.
                    Dim Regex2 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacementString As [String] = Regex2.Replace(Data1, "")
                    uResponseData = replacementString
                Catch ex As Exception
                End Try
                Try
                    Dim Xdoc As New XmlDocument
                    ' With XmlResolver set to Nothing, loading the reply does not fetch any
                    ' external DTD or entity it references.
                    Xdoc.XmlResolver = Nothing
                    Try
                        ' The reply is parsed from memory first. If that fails, GetNewXMLFile is
                        ' given the reply and the document is reloaded from test_Db.XML under
                        ' pfFolderPath, the same file deleted once the report sheet is built. If
                        ' that second load also fails, the outer Catch ends parsing for this
                        ' ledger with no rows added.
                        Xdoc.Load(New StringReader(uResponseData))
                    Catch ex As Exception
                        GetNewXMLFile(uResponseData)
                        Xdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' Absolute path from the ENVELOPE root; a reply with no VOUCHER nodes gives an
                    ' empty list and this ledger adds no rows.
                    Dim xvchtype As XmlNodeList = Xdoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each xvch As XmlNode In xvchtype

                        ' Per-voucher values start empty so a missing node leaves a blank cell
                        ' instead of carrying over the previous voucher's value. AmtDR ends up
                        ' holding the narration and AmtCR the display date.
                        Dim Date1 As String = ""
                        Dim TransType As String = ""
                        Dim VchNo As String = ""
                        Dim PartyLedName As String = ""
                        Dim AmtDR As String = Nothing
                        Dim AmtCR As String = Nothing
                        Dim Flag As String = "NO"

                        ' The four reads share one Try, so they stop at the first missing node.
                        ' SelectSingleNode returns Nothing for an absent child and reading
                        ' InnerText on it throws, so if VOUCHERTYPENAME is absent the number and
                        ' the optional flag are not read either.
                        Try
                            Date1 = xvch.SelectSingleNode("DATE").InnerText
                            TransType = xvch.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VchNo = xvch.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Flag = xvch.SelectSingleNode("ISOPTIONAL").InnerText
                            ' Optional vouchers are marked by prefixing the voucher number, so
                            ' number 12 shows as (Optional)12; the Yes test ignores case.
                            If LCase(Flag) = LCase("Yes") Then
                                VchNo = "(Optional)" & VchNo
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' Read in its own Try so a voucher without a party still keeps its
                            ' date, type and number.
                            PartyLedName = xvch.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' The narration goes to column 7 of the voucher's first row only.
                            AmtDR = xvch.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' DATE is taken as an eight-character yyyymmdd string. The CDate
                            ' result only serves as a check, since the next line overwrites it.
                            ' Both paths build dd, then whatever getMonthName returns for mm, then
                            ' yyyy. A value shorter than eight characters makes the Substring in
                            ' the Catch throw as well, which ends parsing of this ledger's
                            ' remaining vouchers through the outer Catch.
                            If Not Date1 Is Nothing AndAlso Date1 <> "" Then
                                AmtCR = CStr(CDate(Date1.Substring(6, 2) & "/" & Date1.Substring(4, 2) & "/" & Date1.Substring(0, 4)))
                                AmtCR = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            AmtCR = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                        End Try

                        ' Payroll vouchers keep their amounts under employee pay-head allocations
                        ' rather than ledger entries, so they take a separate path. That path
                        ' merges pay heads across employees and may add a balancing Salary Payable
                        ' row. The name test ignores case.
                        If LCase(TransType) = LCase("payroll") Then
                            ' Row count before this voucher adds anything; later searches and
                            ' totals start at this index so they see only the current voucher's
                            ' rows.
                            Dim rcout As Integer = DGV_Display.RowCount
                            Try
                                Try
                                    DGV_Display.Refresh()
                                    ' Makes sure the grid has the eleven columns indexed 0 to 10
                                    ' before a row is added; any error from setting the count is
                                    ' ignored.
                                    DGV_Display.ColumnCount = 11
                                Catch ex As Exception
                                End Try
                                ' The voucher's first row carries date, type, number, party and
                                ' narration; column 1 and the amount are filled by the first entry
                                ' below.
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AmtCR
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TransType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VchNo
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyLedName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = AmtDR

                                ' Only the first employee entry creates rows directly. For each
                                ' later employee, every pay head is added into an existing row
                                ' with the same name, giving one row per pay head per voucher
                                ' rather than one per employee.
                                Dim ALLLedgerEntry As XmlNodeList = xvch.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim Counter As Integer = 0
                                For Each ALD As XmlNode In ALLLedgerEntry
                                    If Counter = 0 Then
                                        Dim PayhrdAll As XmlNodeList = ALD.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim cnt As Integer = 0
                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        For Each Pad As XmlNode In PayhrdAll
                                            ' The first pay head of the first employee fills the
                                            ' row already added for the voucher; each further pay
                                            ' head of that employee gets a row of its own.
                                            If cnt = 0 Then
                                                Try
                                                    Ledname = Pad.SelectSingleNode("PAYHEADNAME").InnerText
                                                    LedAmount = Pad.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try


                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                                ' The sign decides the column: an amount containing
                                                ' a minus goes into column 4 without the minus, any
                                                ' other into column 5. When the text holds an equals
                                                ' sign, only the part after the first = is kept,
                                                ' with the currency prefix removed. So X = -₹ 250.00
                                                ' yields a leading space and 250.00, and the digit
                                                ' filter further down strips the space. Every branch
                                                ' below repeats this rule.
                                                If LedAmount.Contains("-") Then
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                                    End If
                                                End If
                                            Else

                                                ' Further pay heads of the first employee repeat
                                                ' date, type, number and party but leave the
                                                ' narration in column 7 empty.
                                                Try
                                                    DGV_Display.Refresh()
                                                    DGV_Display.ColumnCount = 11
                                                Catch ex As Exception
                                                End Try
                                                DGV_Display.Rows.Add()
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AmtCR
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TransType
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VchNo
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyLedName
                                                Try
                                                    Ledname = Pad.SelectSingleNode("PAYHEADNAME").InnerText
                                                    LedAmount = Pad.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try


                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                                If LedAmount.Contains("-") Then
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                                    End If
                                                End If
                                            End If
                                            cnt = cnt + 1
                                        Next
                                    Else
                                        ' Pay heads of the second and later employees are merged
                                        ' rather than listed.
                                        Dim PayhrdAll As XmlNodeList = ALD.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim cnt As Integer = 0
                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        For Each Pad As XmlNode In PayhrdAll
                                            Try
                                                Ledname = Pad.SelectSingleNode("PAYHEADNAME").InnerText
                                                LedAmount = Pad.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Dim IsLedAvl As Boolean = False
                                            Dim LedIndex As Integer = 0
                                            ' Searches only the rows of this voucher, from rcout
                                            ' onward, for one whose column 1 equals the pay head
                                            ' name; the first match wins and its index is kept in
                                            ' LedIndex.
                                            For i = rcout To DGV_Display.RowCount - 1
                                                If DGV_Display.Rows(i).Cells(1).Value = Ledname Then
                                                    IsLedAvl = True
                                                    LedIndex = i
                                                    Exit For
                                                Else
                                                    IsLedAvl = False
                                                End If
                                            Next
                                            ' Merging adds with CDec to the amount already in the
                                            ' same column, so 1200.00 in column 5 plus 800.00
                                            ' gives 2000. If the new amount's sign differs from
                                            ' the earlier one, it lands in the other column, and
                                            ' the row can hold values in both. A value CDec cannot
                                            ' convert throws to the Catch around the payroll
                                            ' block, which skips the rest of this voucher, its
                                            ' balancing row included.
                                            If IsLedAvl = True Then
                                                If LedAmount.Contains("-") Then
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display.Rows(LedIndex).Cells(4).Value = CDec(DGV_Display.Rows(LedIndex).Cells(4).Value) + CDec(TotalAmount(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_Display.Rows(LedIndex).Cells(4).Value = CDec(DGV_Display.Rows(LedIndex).Cells(4).Value) + CDec(LedAmount.Replace("-", ""))
                                                    End If
                                                Else
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display.Rows(LedIndex).Cells(5).Value = CDec(DGV_Display.Rows(LedIndex).Cells(5).Value) + CDec(TotalAmount(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_Display.Rows(LedIndex).Cells(5).Value = CDec(DGV_Display.Rows(LedIndex).Cells(5).Value) + CDec(LedAmount)
                                                    End If
                                                End If
                                            Else
                                                ' A pay head not yet seen in this voucher gets its
                                                ' own row with date, type, number and name, but no
                                                ' party or narration.
                                                Try
                                                    DGV_Display.Refresh()
                                                    DGV_Display.ColumnCount = 11
                                                Catch ex As Exception
                                                End Try
                                                DGV_Display.Rows.Add()
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AmtCR
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TransType
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VchNo
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                                If LedAmount.Contains("-") Then
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                                    End If
                                                End If
                                            End If


                                        Next
                                    End If
                                    Counter = Counter + 1
                                Next
                                ' When the voucher already has a Salary Payable row (compared
                                ' ignoring case), no balancing row is added.
                                Dim loopExit As Boolean = False
                                For i As Integer = rcout To DGV_Display.RowCount - 1
                                    If LCase(DGV_Display.Rows(i).Cells(1).Value) = LCase("Salary Payable") Then
                                        loopExit = True
                                        Exit For
                                    End If
                                Next
                                ' The balancing row is added first, then columns 4 and 5 of the
                                ' voucher's rows are totalled and the difference goes to the
                                ' opposite side. With column 4 at 1000 and column 5 at 300, 700 is
                                ' written to column 5; with 300 and 1000, 700 goes to column 4.
                                ' When both totals are equal, the row is removed again.
                                If loopExit = False Then
                                    Try
                                        DGV_Display.Refresh()
                                        DGV_Display.ColumnCount = 11
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AmtCR
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TransType
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VchNo
                                    ' Decimal variables declared as Nothing hold zero, so both
                                    ' sums start at 0.
                                    Dim DrTot As Decimal = Nothing
                                    Dim CR As Decimal = Nothing
                                    For i = rcout To DGV_Display.RowCount - 1
                                        DrTot = DrTot + CDec(DGV_Display.Rows(i).Cells(4).Value)
                                        CR = CR + CDec(DGV_Display.Rows(i).Cells(5).Value)
                                    Next
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    If DrTot - CR < 0 Then
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = CR - DrTot
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = DrTot - CR
                                    End If
                                    If DrTot - CR = 0 Then
                                        DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                    End If
                                End If

                            Catch ex As Exception
                            End Try
                        Else
                            ' Non-payroll vouchers get one row per entry from three lists, read in
                            ' this order: LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST, then
                            ' ACCOUNTINGALLOCATIONS.LIST inside ALLINVENTORYENTRIES.LIST.
                            Try
                                DGV_Display.Refresh()
                                DGV_Display.ColumnCount = 11
                            Catch ex As Exception
                            End Try
                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AmtCR
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TransType
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VchNo
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyLedName
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = AmtDR

                            ' Counter is shared by all three lists and never reset between them.
                            ' Only the voucher's very first entry, from whichever list it comes,
                            ' fills the row already added; every later entry adds a new row.
                            Dim ALLLedgerEntry As XmlNodeList = xvch.SelectNodes("LEDGERENTRIES.LIST")
                            Dim Counter As Integer = 0
                            For Each ALD As XmlNode In ALLLedgerEntry
                                If Counter = 0 Then
                                    Dim Ledname As String = ""
                                    Dim LedAmount As String = ""
                                    Try
                                        Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try


                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                    If LedAmount.Contains("-") Then
                                        If LedAmount.Contains("=") Then
                                            Dim TotalAmount() As String
                                            TotalAmount = LedAmount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedAmount.Contains("=") Then
                                            Dim TotalAmount() As String
                                            TotalAmount = LedAmount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                        End If
                                    End If
                                Else
                                    ' Continuation rows repeat date, type, number and party but
                                    ' not the narration, so the narration appears once per
                                    ' voucher.
                                    Try
                                        DGV_Display.Refresh()
                                        DGV_Display.ColumnCount = 11
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AmtCR
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TransType
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VchNo
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyLedName

                                    Dim Ledname As String = ""
                                    Dim LedAmount As String = ""
                                    Try
                                        Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                    If LedAmount.Contains("-") Then
                                        If LedAmount.Contains("=") Then
                                            Dim TotalAmount() As String
                                            TotalAmount = LedAmount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedAmount.Contains("=") Then
                                            Dim TotalAmount() As String
                                            TotalAmount = LedAmount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                        End If
                                    End If
                                End If
                                Counter = Counter + 1
                            Next
                            Try
                                ' Entries from this list also put the bank allocation's
                                ' TRANSACTIONTYPE into column 10; when that node is absent, the
                                ' cell receives Nothing.
                                Dim ALLLedgerEntry1 As XmlNodeList = xvch.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each ALD As XmlNode In ALLLedgerEntry1
                                    If Counter = 0 Then
                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try


                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If
                                        Dim TransactionType As String = Nothing
                                        Try
                                            TransactionType = ALD.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = TransactionType
                                    Else
                                        Try
                                            DGV_Display.Refresh()
                                            DGV_Display.ColumnCount = 11
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AmtCR
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TransType
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VchNo
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyLedName

                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If

                                        Dim TransactionType As String = Nothing
                                        Try
                                            TransactionType = ALD.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = TransactionType
                                    End If
                                    Counter = Counter + 1
                                Next
                            Catch ex As Exception
                            End Try
                            Try
                                ' Accounting allocations nested in inventory entries follow the
                                ' same first-row rule through the shared Counter; these rows get
                                ' no transaction type.
                                Dim ALLLedgerEntry1 As XmlNodeList = xvch.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each ALD As XmlNode In ALLLedgerEntry1
                                    If Counter = 0 Then
                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_Display.Refresh()
                                            DGV_Display.ColumnCount = 11
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = AmtCR
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = TransType
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VchNo
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyLedName

                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Ledname
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If
                                    End If
                                    Counter = Counter + 1
                                Next
                            Catch ex As Exception
                            End Try
                        End If

                    Next
                Catch ex As Exception
                End Try
                ' Parent and primary group are fetched on every ledger pass, for all ledgers in
                ' the books. They are matched against column 1 of every grid row so far, not only
                ' this ledger's rows.
                If Chk_Trans_Parent.Checked = True Or Chk_Trans_PriGrp.Checked = True Then
                    Try
                        Dim connection As New System.Data.Odbc.OdbcConnection()
                        Dim dt_BalanceSheet As New DataTable
                        Try
                            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each
                            ' bitness uses its own DSN name. If neither branch runs, the empty
                            ' connection made above is kept.
                            If IntPtr.Size = 4 Then '32-bit
                                connection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            ElseIf IntPtr.Size = 8 Then '64-bit
                                connection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            End If
                        Catch ex As Exception

                        End Try
                        Dim Query As String = ""
                        Query = ""
                        ' The query returns each ledger's name, parent and primary group; nothing
                        ' in it narrows the list to ledgers present in the grid.
                        Query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                        ' Open sits outside the inner Try, so a connection failure goes straight
                        ' to the outer empty Catch and the group columns stay blank. Close in the
                        ' Finally runs whether or not Fill succeeds.
                        connection.Open()
                        Try
                            Dim dataadapter As New System.Data.Odbc.OdbcDataAdapter(Query, connection)
                            dataadapter.Fill(dt_BalanceSheet)
                        Finally
                            connection.Close()
                        End Try
                        Try
                            For Each row As DataRow In dt_BalanceSheet.Rows
                                For intC As Integer = 0 To DGV_Display.RowCount - 1
                                    ' The name match ignores case. The second result column
                                    ' (parent) goes to grid column 8 and the third (primary group)
                                    ' to column 9.
                                    If LCase(row.Item(0)) = LCase(DGV_Display.Rows(intC).Cells(1).Value) Then
                                        DGV_Display.Rows(intC).Cells(8).Value = row.Item(1)
                                        DGV_Display.Rows(intC).Cells(9).Value = row.Item(2)
                                    End If
                                Next
                            Next
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try


                End If
                ' Runs after every ledger and over all rows, so earlier rows are cleaned again;
                ' that changes nothing because the filter only removes characters. Column 4 loses
                ' its minus sign, then both amount columns keep only digits and the dot, so a
                ' leading space plus 1,250.00 becomes 1250.00. The cleaned values are stored back
                ' as text.
                Try
                    For i As Integer = 0 To DGV_Display.Rows.Count - 1
                        If Not DGV_Display.Rows(i).Cells(4).Value Is Nothing Then
                            DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                            Dim DrAmt As String = CStr(DGV_Display.Rows(i).Cells(4).Value)
                            If DrAmt <> Nothing Then
                                ' For Each walks the string captured when the loop starts, so
                                ' reassigning DrAmt inside the loop does not disturb the
                                ' iteration. One Replace removes every copy of an unwanted
                                ' character at once.
                                For Each c In DrAmt
                                    Select Case c
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c : Continue For
                                        Case Else : DrAmt = DrAmt.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_Display.Rows(i).Cells(4).Value = DrAmt
                        End If
                        If Not DGV_Display.Rows(i).Cells(5).Value Is Nothing Then
                            Dim CrAmt As String = CStr(DGV_Display.Rows(i).Cells(5).Value)
                            If CrAmt <> Nothing Then
                                For Each c In CrAmt
                                    Select Case c
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c : Continue For
                                        Case Else : CrAmt = CrAmt.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_Display.Rows(i).Cells(5).Value = CrAmt
                        End If
                    Next
                Catch ex As Exception
                End Try
                Dim rcout2 As Integer = DGV_Display.Rows.Count
                ' Right-aligns the amount columns in the on-screen grid; the worksheet gets its
                ' own alignment later.
                DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                GFName = "CashBank_Transactions"

            Next
            ' Checked after all ledgers: an empty grid means no voucher produced a row, so no
            ' sheet is created and screen updating is restored before returning.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            '------------------For display all data as view report------------------'
            Dim xlWorkSheet2 As Object
            ' Passing the active sheet as the After argument puts the new sheet directly after it.
            ' Excel makes the added sheet active, and every later ActiveSheet call in this block
            ' relies on that.
            xlWorkSheet2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim bs_Name As String = "Bank_Transaction"
            ' ListOfSheetNames supplies a name based on bs_Name. If it or the rename throws, the
            ' sheet is named from the current SheetFileName value plus the current second.
            Try
                SheetFileName = ListOfSheetNames(bs_Name)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 receives the grid's header texts, which the column deletions below use to find
            ' columns by caption.
            For j As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_Display.Columns(j).HeaderText.ToString
            Next
            Dim xlRange_H As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            xlRange_H.Range("A1", missing).EntireRow.Font.Bold = True
            ' Rows reach Excel through the clipboard: with EnableWithoutHeaderText the copied text
            ' has no header line, so it fits under the headers just written. The clipboard is
            ' cleared after pasting, which also discards whatever the user had copied before.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            Dim dataInClipboard As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
            ' The target starts at A2 and ends in the column given by ConvertToLetter(ColumnCount)
            ' on row RowCount + 1, since row 1 holds headers; 40 grid rows fill rows 2 to 41.
            xlRange_H.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, missing).Select()
            xlRange_H.Paste()
            Clipboard.Clear()
            releaseObject1(xlRange_H)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            '-----------Alignment----------'

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before setting FreezePanes keeps the header row fixed while
            ' scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Autofit can make long text columns very wide, so any column wider than 80 is capped
            ' at 80 and set to wrap.
            For j As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
            Next
            ' Columns A, D, E and F end up right-aligned, overriding the left alignment set on the
            ' used range and on column A above.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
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
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            ' Deletes columns whose header matches an unticked option. The scan runs from column
            ' 15 down to 1, so each deletion only shifts columns already checked. Fifteen is an
            ' upper bound above the eleven grid columns.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim y As Integer = 15
                Do While y >= 1
                    If Chk_Trans_PriGrp.Checked = False Then
                        ' Headers are compared exactly, so PrimaryGroup, Parent, Narration,
                        ' PartyLedgerName and Trans_Type must match the grid's HeaderText values
                        ' for a column to be removed.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Trans_Parent.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_ShowNarrations.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_PartyLedName.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "PartyLedgerName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_TransType.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Trans_Type" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    y = y - 1
                Loop

            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' The file the parse fallback loads from is removed once the report exists; when
                ' it was never created, nothing happens.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try

            Catch ex As Exception
            End Try

            ' Opening and closing balances for the ledger are merged into the report sheet and
            ' sorted in with its transactions.
            If Chk_BBOBCB.Checked = True Then
                ' First empty row below the report, measured while the report sheet is still
                ' active; the balance rows are pasted here later.
                Dim rcout As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                'TrailBalance
                Dim StartDate12 As String = Nothing
                Dim EndDate12 As String = Nothing
                StartDate12 = Trim(Txt_StartingPeriod.Text)
                EndDate12 = Trim(Txt_EndingPeriod.Text)
                Dim OpBal As String = Nothing
                Dim ClsBal As String = Nothing
                ' Both select lists produce rows of the same shape: the period text as Date, the
                ' ledger name, OB or CB as the type, a blank number, the balance, and blank Debit
                ' and Credit placeholders filled from the balance further down. The period text
                ' goes through EscapeSqlLiteral because it sits inside a quoted literal.
                OpBal = "'" & EscapeSqlLiteral(Txt_StartingPeriod.Text) & "'" & " as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                ClsBal = "'" & EscapeSqlLiteral(Txt_EndingPeriod.Text) & "'" & " as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"
                Dim ObjCon As Object = Nothing
                Try
                    Dim qrt As Excel.QueryTable
                    Dim RecSet As Object = Nothing
                    Try
                        ' Uses the same bitness choice as the ODBC lookup. If the open fails,
                        ' progress stops, screen updating is restored, a message is shown and the
                        ' method returns; the report sheet already built stays in the workbook.
                        ' The Finally at the end closes ObjCon if it holds a connection.
                        If IntPtr.Size = 4 Then '32-bit
                            ObjCon = CreateObject("ADODB.Connection")
                            ObjCon.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then '64-bit
                            ObjCon = CreateObject("ADODB.Connection")
                            ObjCon.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    Dim FirstRow As Integer = 1
                    Try
                        RecSet = CreateObject("ADODB.Recordset")
                        RecSet.CursorLocation = 3
                        Try
                            ' Ledger is the value left by the last pass of the ledger loop above;
                            ' its "&amp;" is turned back into "&" for the query. Rb_Greater keeps
                            ' the opening row only when the opening balance is above zero. The
                            ' closing query below has no such filter.
                            If Rb_All.Checked = True Then
                                RecSet.Open("Select " & OpBal & " from  Ledger Where $Name = '" & EscapeSqlLiteral(Ledger.Replace("&amp;", "&")) & "'", ObjCon, 1, 3)
                            ElseIf Rb_Greater.Checked = True Then
                                RecSet.Open("Select " & OpBal & " from  Ledger Where $Name = '" & EscapeSqlLiteral(Ledger.Replace("&amp;", "&")) & "' And $OpeningBalance > 0", ObjCon, 1, 3)
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    ' The balances land on a scratch sheet first, which becomes the active sheet.
                    ' If a TrailBalance sheet already exists, the rename throws and the current
                    ' second is appended; TblName tracks whichever name was used so the sheet can
                    ' be deleted later.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                        TblName = "TrailBalance"
                    Catch ex As Exception
                        TblName = "TrailBalance" & "_" & Now.Second
                        Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try
                    ' The first query table writes its field names in row 1 and the opening rows
                    ' beneath them.
                    qrt = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=RecSet, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                    qrt.Refresh()
                    Try
                        RecSet = CreateObject("ADODB.Recordset")
                        RecSet.CursorLocation = 3
                        RecSet.Open("Select " & ClsBal & " from  Ledger Where $Name ='" & EscapeSqlLiteral(Ledger.Replace("&amp;", "&")) & "'", ObjCon, 1, 3)
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    ' The closing query table starts on the first empty row, so its field-name row
                    ' sits at rcout1 with its data below. That row is deleted further down, so the
                    ' closing rows directly follow the opening rows.
                    Dim rcout1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    qrt = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=RecSet, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rcout1))
                    cDs = New DataSet()
                    qrt.Refresh()
                    ' Closed and set to Nothing here so the Finally at the end does not close it a
                    ' second time.
                    ObjCon.Close()
                    ObjCon = Nothing

                    Try
                        ' StartDate1 and EndDate1 are form fields read as Date; they replace the
                        ' period text the queries returned in column 1.
                        Dim StartDate2 As Date = StartDate1
                        Dim Enddate2 As Date = EndDate1

                        ' Turned off so deleting the scratch sheet later does not raise a
                        ' confirmation prompt.
                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        ' Strips $ from every cell in the contiguous header block starting at A1,
                        ' so captions that came from field names carry no $.
                        Dim r As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        r.Select()
                        Dim Del As Object = Globals.ThisAddIn.Application.Selection
                        Del.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Rows(rcout1 & ":" & rcout1).select()
                        Dim row As Object = Globals.ThisAddIn.Application.Selection
                        ' Removes the closing query table's field-name row; the closing data moves
                        ' up one row to start at rcout1.
                        row.entirerow.delete(Shift:=Excel.XlDirection.xlUp)
                        Dim rowcountTD2 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                        ' After that deletion, rows 2 to rcout1 - 1 hold opening rows and get the
                        ' start date, and rows from rcout1 on hold closing rows and get the end
                        ' date.
                        For i = 2 To rowcountTD2
                            If i < rcout1 Then
                                Globals.ThisAddIn.Application.Cells(i, 1).value = StartDate2
                            Else
                                Globals.ThisAddIn.Application.Cells(i, 1).value = Enddate2
                            End If
                            ' The balance in column 5 is split by sign. A positive balance goes to
                            ' column 7 with column 6 set to 0; otherwise its absolute value goes
                            ' to column 6 with column 7 set to 0. So -5000 gives 5000 and 0, 1200
                            ' gives 0 and 1200, and zero gives 0 in both.
                            Try
                                If Globals.ThisAddIn.Application.Cells(i, 5).value > 0 Then
                                    Globals.ThisAddIn.Application.Cells(i, 7).value = Globals.ThisAddIn.Application.Cells(i, 5).value
                                    Globals.ThisAddIn.Application.Cells(i, 6).value = 0
                                Else
                                    Globals.ThisAddIn.Application.Cells(i, 7).value = 0
                                    Globals.ThisAddIn.Application.Cells(i, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(i, 5).value)
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                        ' Once the raw balance column is removed, the two split columns shift to E
                        ' and F, the columns given Comma style on the report sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
                        'alignments & highlight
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


                        'Sort the balances by ledger name
                        Dim xlrng As String
                        ' UsedRange.address is absolute, like $A$1:$F$9; swapping $A$1 for $A$2
                        ' leaves the header out of both the sort and the copy. This works only
                        ' when the used range starts at A1.
                        xlrng = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        xlrng = xlrng.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(xlrng).select()
                        ' Sorts the scratch sheet's rows by their second column, the ledger name,
                        ' in ascending order.
                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            .SortFields.Clear()
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With
                        ' Copy the balances into the transactions sheet
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        ' The sorted balance rows are pasted on the report sheet at row rcout,
                        ' directly under its last transaction row.
                        Globals.ThisAddIn.Application.ActiveSheet.range(xlrng).select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rcout).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        'Sort the transactions sheet by ledger name
                        xlrng = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        xlrng = xlrng.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(xlrng).select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            .SortFields.Clear()
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With
                        Dim TotalRange As String = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                        TotalRange = TotalRange.Replace("$", "")
                        Dim arr_TotalRange() As String = TotalRange.Split(":")

                        ' Final ordering of the whole report sheet: ascending by column A, then by
                        ' column D, comparing values, with row 1 kept as a header. This replaces
                        ' the name order set just above.
                        Try
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                                .Header = Excel.XlYesNoGuess.xlYes
                                .MatchCase = False
                                .Orientation = Excel.Constants.xlBoth
                                .SortMethod = Excel.XlSortMethod.xlPinYin
                                .Apply()
                            End With
                        Catch ex As Exception
                        End Try
                        ' A2's format is copied onto all of column A, so the dates written from
                        ' the balance block show in the same format as the transaction dates;
                        ' setting CutCopyMode to False ends the copy mode.
                        Try
                            Globals.ThisAddIn.Application.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Globals.ThisAddIn.Application.Range("A2").Select()
                        Catch ex As Exception
                        End Try
                        ' With alerts off, the scratch sheet is deleted without a prompt and the
                        ' report sheet is selected again.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        '-----------Alignment----------' 
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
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
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                Finally
                    Try
                        If ObjCon IsNot Nothing Then ObjCon.Close()
                    Catch
                    End Try
                End Try

            End If

            ' Both calls run whether or not the balance block ran; any error from them is ignored.
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                If uResponseData = Nothing Then
                    EndProgressBar()
                    MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try

            EndProgressBar()
        Catch ex As Exception
            ' An unexpected error anywhere above ends the run here and turns Excel screen updating
            ' and alerts back on.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a single-quoted query literal,
    ''' turning a'b into a''b. Nothing is returned unchanged, and other characters are left as they
    ''' are.
    ''' </summary>
    Private Shared Function EscapeSqlLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function
End Class
