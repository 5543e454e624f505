' Fetches accounting data as XML, turns each voucher into rows of the DGV_Display grid, and
' exports either that grid or the result of an SQL query to a new Excel worksheet. The Load
' handler picks one reader by the shared AIXMLStatus value. Each reader copies AIXMLRequest into
' RequestXML, calls Response_TallyRequest, and strips characters the XML parser rejects. If
' parsing fails, it reloads a filtered copy that GetNewXMLFile writes to disk. It then fills grid
' columns 0 to 6 (date, ledger, voucher type, number, debit, credit, narration) and stores a sheet
' name in SheetName2Display. Btn_ExportToExcel_Click checks the row counts of both grids to choose
' between MasterDetailsByAIgeneratedQuery and SaveInExcel, and SaveInExcel names its sheet from
' SheetName2Display.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Public Class Frm_PreviewResult

    ''' <summary>
    ''' Each reader sets this base name for the exported sheet, and SaveInExcel passes it to
    ''' ListOfSheetNames. It stays Nothing in the PreviewResponse mode and in the fallback mode. It
    ''' also stays Nothing when the register request matches none of the known IDs.
    ''' </summary>
    Private SheetName2Display As String = Nothing

    ''' <summary>
    ''' Dispatches on the shared AIXMLStatus string. Three values run a reader that fetches and
    ''' parses data. "PreviewResponse" only shows text, and any other value shows the existing
    ''' preview grid without sending a request.
    ''' </summary>
    Private Sub Frm_PreviewResult_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Preview Report"
        ' The export button is shown by default, and only the PreviewResponse branch hides it,
        ' because that mode has nothing to export.
        Btn_ExportToExcel.Visible = True

        ' "True" selects the day-book reader. That reader splits payroll vouchers by pay head and
        ' flattens other vouchers by ledger entry.
        If AIXMLStatus = "True" Then
            ReadXMLResponse()
        ElseIf AIXMLStatus = "LedgerWise" Then
            ReadLedgerWiseTransactions()
        ElseIf AIXMLStatus = "Registers" Then
            ReadXMLResponse4Registers()
        ElseIf AIXMLStatus = "PreviewResponse" Then
            ' Shows the prepared request text in the rich text box and hides both grids, so no
            ' request is sent in this mode.
            DGV_Display.Visible = False
            RTxtBox_ResponseFromAIAgent.Visible = True
            DGV_PreviewResult.Visible = False
            RTxtBox_ResponseFromAIAgent.Text = AI_PreviewResponse
            Me.Text = "View Query/XML request"
            Btn_ExportToExcel.Visible = False
        Else
            ' Fallback for any other status: DGV_PreviewResult is shown as it stands and no
            ' request is sent.
            DGV_Display.Visible = False
            RTxtBox_ResponseFromAIAgent.Visible = False
            DGV_PreviewResult.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only the Cancel path sets this shared flag before closing; the export path closes the form
    ''' without changing it.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        AIInTallyReportStatus = "True"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Day-book reader. It fetches the response, removes encoded line breaks, quotes and control
    ''' characters, and parses it. It then walks every voucher under the collection path, adding one
    ''' grid row per ledger, pay head or allocation entry. After that, one pass strips every cell in
    ''' columns 4 and 5 to digits and dots. If the fetch fails it shows a message and returns with
    ''' the grid empty. If only the parse fails, it still shows whatever rows were added before the
    ''' failure.
    ''' </summary>
    Private Sub ReadXMLResponse()
        STartProgressBar()
        Dim RSeponseForTallyRequest As String = Nothing
        Try
            RSeponseForTallyRequest = Nothing
            ' RequestXML is set from AIXMLRequest just before Response_TallyRequest is called, and
            ' that call takes no argument.
            RequestXML = Nothing
            StartProgressBar1()
            Try
                RequestXML = AIXMLRequest
                RSeponseForTallyRequest = Nothing
                ' If the request throws, the catch below ends the progress indicator, shows the
                ' error, restores Excel screen updating and leaves the method.
                RSeponseForTallyRequest = Response_TallyRequest()
                Try
                    ' Removes every literal question mark from the response. When the response is
                    ' Nothing, Replace throws and the empty catch leaves it Nothing, so the check
                    ' further down ends the method quietly.
                    RSeponseForTallyRequest = RSeponseForTallyRequest.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' Exceptions from HttpReplace are ignored here and in the repeat call below,
                    ' so it never stops the fetch.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Leaving here skips the grid setup, the sheet name and the temp-file cleanup at
                ' the end, so the form shows whichever grid its default visibility gives.
                EndProgressBar()
                System.Windows.Forms.MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            EndProgressBar()

            STartProgressBar()

            ' In VB, comparing a String with Nothing by = is also true for the empty string, so an
            ' empty response ends the method here just like a missing one.
            If RSeponseForTallyRequest = Nothing Then
                EndProgressBar()
                Exit Sub
            Else
                Try
                    Dim input As String = RSeponseForTallyRequest
                    ' Encoded CR/LF, &quot; and &#4; references are removed before parsing. The
                    ' CR/LF pair is listed first so it is removed as one match. &#4; refers to a
                    ' control character XML 1.0 does not allow, and XmlDocument would reject the
                    ' whole text because of it.
                    Dim pattern1 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;|&#4;", RegexOptions.Compiled)
                    Dim substitution As String = ""
                    Dim result1 As String = pattern1.Replace(input, substitution)
                    RSeponseForTallyRequest = result1
                Catch ex As Exception

                End Try
                Try
                    ' U+0005 is a control character that XML 1.0 does not allow, so it is turned
                    ' into a space rather than letting XmlDocument reject the whole response.
                    RSeponseForTallyRequest = RSeponseForTallyRequest.Replace(ChrW(&H5), " ")
                Catch ex As Exception

                End Try


                Try
                    '---------------Parse XML This Script--------------------------
                    Dim doc As Xml.XmlDocument = New Xml.XmlDocument()
                    Try
                        ' The first attempt parses the text in memory. If it fails, GetNewXMLFile
                        ' writes a copy without its UDF lines to the temp file and that file is
                        ' loaded instead. If the second load also throws, the exception goes to
                        ' the outer empty catch, so no voucher rows are added but the cleanup and
                        ' display steps still run.
                        doc.Load(New StringReader(RSeponseForTallyRequest))
                    Catch ex As Exception
                        GetNewXMLFile(RSeponseForTallyRequest)
                        doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try
                    ' An absolute XPath, so only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. A response with another layout
                    ' yields an empty list and an empty grid.
                    Dim nodes As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")


                    ' Each voucher produces at least one row: payroll vouchers produce one per
                    ' distinct pay head plus a balancing row, and other vouchers produce one per
                    ' entry.
                    For Each node As Xml.XmlNode In nodes
                        Dim DARALLVoucherDate As String = ""
                        Dim DARALLVoucherType As String = ""
                        Dim DARALLVoucherNumber As String = ""
                        Dim DARALLPARTYNAME As String = ""

                        Dim DARALLNARRATION As String = Nothing
                        Dim PreferedVoucherDate As String = Nothing

                        Try
                            ' SelectSingleNode returns Nothing for a missing child, and reading
                            ' InnerText then throws. A missing DATE therefore also skips reading
                            ' VOUCHERTYPENAME and VOUCHERNUMBER, which stay "", so the voucher
                            ' falls into the non-payroll branch.
                            DARALLVoucherDate = node.SelectSingleNode("DATE").InnerText
                            DARALLVoucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            Try
                                ' Attendance vouchers are skipped entirely and produce no rows.
                                If DARALLVoucherType = "Attendance" Then Continue For
                            Catch ex As Exception
                            End Try

                            DARALLVoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            ' Party name is read but never written to the grid; a missing
                            ' PARTYNAME just leaves it "".
                            DARALLPARTYNAME = node.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try

                        Try
                            DARALLNARRATION = node.SelectSingleNode("NARRATION").InnerText
                            ' Only this exact literal sequence is removed from the narration text.
                            ' Other line-break forms that survive the earlier regex pass stay in
                            ' the text.
                            DARALLNARRATION = DARALLNARRATION.Replace("&#13;&#10;", "")
                        Catch ex As Exception
                        End Try
                        Try
                            ' Nothing and the empty string, which is the default when DATE is
                            ' missing, both skip the block and leave the date blank.
                            If DARALLVoucherDate IsNot Nothing AndAlso DARALLVoucherDate <> "" Then
                                ' DATE is read as yyyyMMdd: characters 0–3 are the year, 4–5 the
                                ' month and 6–7 the day. The Date.Parse result is overwritten on
                                ' the next line, so it only acts as a check, and the catch builds
                                ' the same "dd Mon yyyy" text. A DATE shorter than 8 characters
                                ' makes Substring throw inside the catch as well. That exception
                                ' leaves the voucher loop, and the vouchers after it are not read.
                                PreferedVoucherDate = Format(Date.Parse(DARALLVoucherDate.Substring(6, 2) & "/" & DARALLVoucherDate.Substring(4, 2) & "/" & DARALLVoucherDate.Substring(0, 4)))
                                PreferedVoucherDate = DARALLVoucherDate.Substring(6, 2) & " " & getMonthName(DARALLVoucherDate.Substring(4, 2)) & " " & DARALLVoucherDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            PreferedVoucherDate = DARALLVoucherDate.Substring(6, 2) & " " & getMonthName(DARALLVoucherDate.Substring(4, 2)) & " " & DARALLVoucherDate.Substring(0, 4)
                        End Try

                        Dim i = DGV_Display.Columns.Count

                        ' LCase on both sides makes the payroll test case-insensitive, so
                        ' "Payroll" and "PAYROLL" both take this branch.
                        If LCase(DARALLVoucherType) = LCase("payroll") Then
                            ' This marks the first row that belongs to this voucher. The pay-head
                            ' merge search and the Salary Payable sums only look at rows from this
                            ' index onward, so earlier vouchers never mix in.
                            Dim PreviousLastRowCount As Integer = DGV_Display.RowCount

                            ' One Try covers the whole payroll voucher. An exception anywhere
                            ' drops the rest of this voucher, but the rows it already added stay
                            ' in the grid.
                            Try
                                Try
                                    DGV_Display.Refresh()
                                Catch ex As Exception
                                End Try

                                ' The voucher's first row carries the date, type, number and
                                ' narration. Rows added later for the same voucher get no
                                ' narration.
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = DARALLNARRATION

                                ' Employee entries are read under each category entry. The first
                                ' employee decides which pay-head rows exist, and later employees
                                ' are merged into those rows by name.
                                Dim EmployeeEntriesNodes As Xml.XmlNodeList = node.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim rowIndex As Integer = 0
                                For Each CatEmployeeEntriesNode As Xml.XmlNode In EmployeeEntriesNodes
                                    ' For the first employee, every pay-head allocation gets its
                                    ' own row. The first allocation fills the header row that was
                                    ' just added.
                                    If rowIndex = 0 Then
                                        'first entry
                                        Dim PayHeadAllocations As Xml.XmlNodeList = CatEmployeeEntriesNode.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim rowIndex2 As Integer = 0
                                        Dim ledgername As String = ""
                                        Dim amount As String = ""
                                        ' ledgername and amount are declared outside this loop, so
                                        ' an allocation missing PAYHEADNAME or AMOUNT reuses the
                                        ' previous allocation's values instead of blanks.
                                        For Each CatPayHeadAllocationsNode As Xml.XmlNode In PayHeadAllocations
                                            If rowIndex2 = 0 Then
                                                'first entry
                                                Try
                                                    ledgername = CatPayHeadAllocationsNode.SelectSingleNode("PAYHEADNAME").InnerText
                                                    amount = CatPayHeadAllocationsNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                                ' The sign picks the column: text with a minus goes
                                                ' to Debit (4) and anything else to Credit (5). With
                                                ' an "=" in the text only the part after the first
                                                ' "=" is kept, so "x=-₹ 120.00" becomes "-₹ 120.00"
                                                ' and then "120.00".
                                                If amount.Contains("-") Then
                                                    If amount.Contains("=") Then
                                                        Dim spstring() As String = amount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                                    Else
                                                        ' Without "=", every minus sign is removed, so
                                                        ' "-1200.50" becomes "1200.50".
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If amount.Contains("=") Then
                                                        Dim spstring() As String = amount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount
                                                    End If
                                                End If
                                            Else
                                                ' Later pay heads of the first employee each get a
                                                ' new row that repeats the date, type and number but
                                                ' leaves narration blank.
                                                Try
                                                    DGV_Display.Refresh()
                                                Catch ex As Exception
                                                End Try
                                                DGV_Display.Rows.Add()
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                                                Try
                                                    ledgername = CatPayHeadAllocationsNode.SelectSingleNode("PAYHEADNAME").InnerText
                                                    amount = CatPayHeadAllocationsNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                                If amount.Contains("-") Then
                                                    If amount.Contains("=") Then
                                                        Dim spstring() As String = amount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If amount.Contains("=") Then
                                                        Dim spstring() As String = amount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount
                                                    End If
                                                End If
                                            End If
                                            rowIndex2 += 1
                                        Next
                                    Else
                                        ' For the second and later employees, each pay head is
                                        ' added into an existing row of this voucher with the same
                                        ' name. A new row is added only when no row in this
                                        ' voucher has that name.
                                        Dim EmployeeEntries As Xml.XmlNodeList = CatEmployeeEntriesNode.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim rowIndex2 As Integer = 0
                                        Dim ledgername As String = ""
                                        Dim amount As String = ""
                                        For Each CatPayHeadAllocationsNode As Xml.XmlNode In EmployeeEntries

                                            ' Here the two values are set fresh on each pass only
                                            ' if both nodes exist. When PAYHEADNAME is missing,
                                            ' both keep the values from the previous allocation.
                                            Try
                                                ledgername = CatPayHeadAllocationsNode.SelectSingleNode("PAYHEADNAME").InnerText
                                                amount = CatPayHeadAllocationsNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            Dim AddNewRow As Boolean = False
                                            Dim RowNoIncurrentRange As Integer = 0
                                            ' A linear search over this voucher's rows. The first
                                            ' row whose ledger cell equals the pay-head name is
                                            ' used.
                                            For i1 = PreviousLastRowCount To DGV_Display.RowCount - 1
                                                If DGV_Display.Rows(i1).Cells(1).Value = ledgername Then
                                                    AddNewRow = True
                                                    RowNoIncurrentRange = i1
                                                    Exit For
                                                Else
                                                    AddNewRow = False
                                                End If
                                            Next

                                            ' The amount is added to the column its own sign
                                            ' selects, whatever column the matched row used
                                            ' before. CDec(Nothing) is 0, so if a matched row
                                            ' holds 500.00 in Debit and the new amount is a
                                            ' positive 200.00, the row's empty Credit cell becomes
                                            ' 200.
                                            If AddNewRow = True Then
                                                If amount.Contains("-") Then
                                                    If amount.Contains("=") Then
                                                        Dim spstring() As String = amount.Split("=")
                                                        ' CDec keeps the paise: 1200.50 + 300.25 gives
                                                        ' 1500.75. A value CDec cannot convert throws into
                                                        ' the Try around the payroll block, which abandons
                                                        ' the rest of this voucher, including the Salary
                                                        ' Payable row.
                                                        DGV_Display.Rows(RowNoIncurrentRange).Cells(4).Value = CDec(DGV_Display.Rows(RowNoIncurrentRange).Cells(4).Value) + CDec(spstring(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_Display.Rows(RowNoIncurrentRange).Cells(4).Value = CDec(DGV_Display.Rows(RowNoIncurrentRange).Cells(4).Value) + CDec(amount.Replace("-", ""))
                                                    End If
                                                Else
                                                    If amount.Contains("=") Then
                                                        Dim spstring() As String = amount.Split("=")
                                                        DGV_Display.Rows(RowNoIncurrentRange).Cells(5).Value = CDec(DGV_Display.Rows(RowNoIncurrentRange).Cells(5).Value) + CDec(spstring(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_Display.Rows(RowNoIncurrentRange).Cells(5).Value = CDec(DGV_Display.Rows(RowNoIncurrentRange).Cells(5).Value) + CDec(amount)
                                                    End If
                                                End If
                                            Else
                                                ' No row with this name yet, so a new row is added
                                                ' and filled like the first employee's rows.
                                                Try
                                                    DGV_Display.Refresh()
                                                Catch ex As Exception
                                                End Try
                                                DGV_Display.Rows.Add()
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                                If amount.Contains("-") Then
                                                    If amount.Contains("=") Then
                                                        Dim spstring() As String = amount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If amount.Contains("=") Then
                                                        Dim spstring() As String = amount.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount
                                                    End If
                                                End If
                                            End If
                                        Next

                                    End If
                                    rowIndex += 1
                                Next

                                ' Checks whether the pay heads already include a Salary Payable
                                ' row, case-insensitively and only within this voucher's rows.
                                Dim newsdadd As Boolean = False
                                For row = PreviousLastRowCount To DGV_Display.RowCount - 1
                                    If LCase(DGV_Display.Rows(row).Cells(1).Value) = LCase("Salary Payable") Then
                                        newsdadd = True
                                        Exit For
                                    End If
                                Next
                                ' When the pay heads have no Salary Payable row, a balancing row
                                ' is added so that this voucher's debits and credits match.
                                If Not newsdadd Then
                                    'Add salary Payable Ledger
                                    Try
                                        DGV_Display.Refresh()
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber

                                    ' Sums include every row of this voucher, including the row
                                    ' just added, whose amount cells are Nothing and add 0.
                                    Dim sum1 As Decimal = 0.00
                                    Dim sum2 As Decimal = 0.00

                                    ' For example, Debit cells totalling 1500.75 and Credit cells
                                    ' totalling 1200.00 give sum1 > sum2, so 300.75 is written to
                                    ' Credit (column 5).
                                    For lr As Integer = PreviousLastRowCount To DGV_Display.RowCount - 1
                                        sum1 += CDec(DGV_Display.Rows(lr).Cells(4).Value)
                                        sum2 += CDec(DGV_Display.Rows(lr).Cells(5).Value)
                                    Next
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' When the credits exceed the debits the balance goes to
                                    ' Debit, since the cleanup pass after all vouchers removes
                                    ' every character except digits and dots, sign included.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(If(sum1 < sum2, 4, 5)).Value = Math.Abs(sum1 - sum2)
                                    ' A voucher that already balances would get a zero row, so
                                    ' that row is removed again.
                                    If (sum1 - sum2) = 0 Then
                                        DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                    End If
                                End If

                            Catch ex As Exception
                            End Try
                        Else
                            ' Non-payroll voucher: a header row with date, type, number and
                            ' narration, which the first entry from any of the three lists below
                            ' fills.
                            Try
                                DGV_Display.Refresh()
                            Catch ex As Exception
                            End Try

                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = DARALLNARRATION

                            ' rowIndex is shared by the ledger-entry, all-ledger-entry and
                            ' inventory-allocation lists. Only the first entry across all three
                            ' fills the header row, and every later entry adds a row. A voucher
                            ' with no entries keeps one row with blank ledger and amounts.
                            Dim LedgerEntriesNodes As Xml.XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                            Dim rowIndex As Integer = 0
                            For Each ledgerNode As Xml.XmlNode In LedgerEntriesNodes
                                ' Here ledgername and amount are declared inside each branch, so a
                                ' missing LEDGERNAME or AMOUNT gives a blank row, not values from
                                ' the previous entry.
                                If rowIndex = 0 Then
                                    'first entry
                                    Dim ledgername As String = ""
                                    Dim amount As String = ""
                                    Try
                                        ledgername = ledgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                        amount = ledgerNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                    ' The same sign and "=" rules as the payroll rows decide the
                                    ' column and strip the currency text.
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim spstring() As String = amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim spstring() As String = amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_Display.Refresh()
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber

                                    Dim ledgername As String = ""
                                    Dim amount As String = ""
                                    Try
                                        ledgername = ledgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                        amount = ledgerNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim spstring() As String = amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                        End If
                                    Else
                                        If amount.Contains("=") Then
                                            Dim spstring() As String = amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                        End If
                                    End If
                                End If
                                rowIndex += 1
                            Next

                            ' Ledger lines in ALLLEDGERENTRIES.LIST continue the same rowIndex, so
                            ' they fill the header row only when LEDGERENTRIES.LIST was empty.
                            Try
                                Dim EmployeeEntriesNodes As Xml.XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each CatEmployeeEntriesNode As Xml.XmlNode In EmployeeEntriesNodes
                                    ' rowIndex is still 0 only when LEDGERENTRIES.LIST had no
                                    ' entries, so the first all-ledger entry then fills the header
                                    ' row.
                                    If rowIndex = 0 Then
                                        'first entry
                                        Dim ledgername As String = ""
                                        Dim amount As String = ""
                                        Try
                                            ledgername = CatEmployeeEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                            amount = CatEmployeeEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                        If amount.Contains("-") Then
                                            If amount.Contains("=") Then
                                                Dim spstring() As String = amount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                            End If
                                        Else
                                            If amount.Contains("=") Then
                                                Dim spstring() As String = amount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_Display.Refresh()
                                        Catch ex As Exception
                                        End Try

                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                                        Dim ledgername As String = ""
                                        Dim amount As String = ""
                                        Try
                                            ledgername = CatEmployeeEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                            amount = CatEmployeeEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                        If amount.Contains("-") Then
                                            If amount.Contains("=") Then
                                                Dim spstring() As String = amount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                            End If
                                        Else
                                            If amount.Contains("=") Then
                                                Dim spstring() As String = amount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                            End If
                                        End If

                                    End If
                                    rowIndex += 1
                                Next
                            Catch ex As Exception
                            End Try

                            ' Accounting allocations nested under inventory entries are read last,
                            ' after both ledger lists.
                            Try
                                Dim EmployeeEntriesNodes As Xml.XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each CatEmployeeEntriesNode As Xml.XmlNode In EmployeeEntriesNodes
                                    If rowIndex = 0 Then
                                        'first entry
                                        Dim ledgername As String = ""
                                        Dim amount As String = ""
                                        Try
                                            ledgername = CatEmployeeEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                            amount = CatEmployeeEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                        If amount.Contains("-") Then
                                            If amount.Contains("=") Then
                                                Dim spstring() As String = amount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                            End If
                                        Else
                                            If amount.Contains("=") Then
                                                Dim spstring() As String = amount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_Display.Refresh()
                                        Catch ex As Exception
                                        End Try

                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                                        Dim ledgername As String = ""
                                        Dim amount As String = ""
                                        Try
                                            ledgername = CatEmployeeEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                            amount = CatEmployeeEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                        If amount.Contains("-") Then
                                            If amount.Contains("=") Then
                                                Dim spstring() As String = amount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                            End If
                                        Else
                                            If amount.Contains("=") Then
                                                Dim spstring() As String = amount.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                            End If
                                        End If

                                    End If
                                    rowIndex += 1
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If

            ' Cleanup pass over every row. Columns 4 and 5 keep only digits and dots, so
            ' "1,200.50" becomes "1200.50". Payroll cells that hold Decimal values become strings
            ' here.
            Try
                For i = 0 To DGV_Display.Rows.Count - 1
                    If Not DGV_Display.Rows(i).Cells(4).Value Is Nothing Then
                        DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim dgvcstr As String = DGV_Display.Rows(i).Cells(4).Value
                        ' An empty string also compares equal to Nothing in VB, so empty cells
                        ' skip the filter and are written back unchanged.
                        If dgvcstr <> Nothing Then
                            ' For Each walks the string as it was when the loop began, so
                            ' reassigning dgvcstr inside the loop is allowed. Each Replace removes
                            ' every copy of that character at once.
                            For Each k As Char In dgvcstr
                                Select Case k
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case "."
                                    Case "0"
                                    Case Else
                                        dgvcstr = dgvcstr.Replace(k, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display.Rows(i).Cells(4).Value = dgvcstr
                    End If
                    If Not DGV_Display.Rows(i).Cells(5).Value Is Nothing Then
                        Dim dgvcstr As String = DGV_Display.Rows(i).Cells(5).Value
                        If dgvcstr <> Nothing Then
                            For Each k As Char In dgvcstr
                                Select Case k
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case "."
                                    Case "0"
                                    Case Else
                                        dgvcstr = dgvcstr.Replace(k, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display.Rows(i).Cells(5).Value = dgvcstr
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Right-aligns the two amount columns on screen; the Excel export sets its own
            ' alignment.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            DGV_PreviewResult.Visible = False
            RTxtBox_ResponseFromAIAgent.Visible = False
            DGV_Display.Visible = True

            ' Set only on paths that reach this point. The early exit after a failed fetch leaves
            ' the previous value.
            SheetName2Display = "DayBookTrans"
            EndProgressBar()

            ' The temp file exists only if the in-memory parse failed. It is deleted here so the
            ' next fallback starts from a fresh file.
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                Else
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ledger-wise reader. It collects each DSP display element of the response into its own list,
    ''' then builds one grid row per date by position and removes the voucher-number and narration
    ''' columns. Unlike the other readers, a failed fetch shows a message but does not exit. With a
    ''' Nothing response every later step throws into its catch, so the result is an empty grid with
    ''' the two columns removed.
    ''' </summary>
    Private Sub ReadLedgerWiseTransactions()
        Dim RSeponseForTallyRequest As String = Nothing
        RequestXML = AIXMLRequest
        Try
            RSeponseForTallyRequest = Nothing
            ' No progress indicator is started in this reader, although the error and parse paths
            ' still call EndProgressBar.
            RSeponseForTallyRequest = Response_TallyRequest()
            Try
                RSeponseForTallyRequest = RSeponseForTallyRequest.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' Execution goes on after this message, so the parse and column removal below still
            ' run on a Nothing response.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            System.Windows.Forms.MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        Try
            ' Unlike the other readers, every literal double quote is removed here, not only
            ' &quot; references.
            RSeponseForTallyRequest = RSeponseForTallyRequest.Replace("""", "").Trim
        Catch ex As Exception

        End Try

        ' Nothing and "" both count as no response here. The steps below still run, and each fails
        ' into its own catch.
        If RSeponseForTallyRequest = Nothing Then
            EndProgressBar()
        Else
            Try
                Dim input As String = RSeponseForTallyRequest
                ' Unlike the day-book pattern, this one has no &#4; alternative, so that reference
                ' stays in the text.
                Dim pattern1 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim substitution As String = ""
                Dim result1 As String = pattern1.Replace(input, substitution)
                RSeponseForTallyRequest = result1
            Catch ex As Exception
            End Try
        End If

        Try
            ' Turns U+0005, a control character XML 1.0 does not allow, into a space before
            ' parsing.
            RSeponseForTallyRequest = RSeponseForTallyRequest.Replace(ChrW(&H5), " ")
        Catch ex As Exception

        End Try

        Try

            '---------------Parse XML This Script--------------------------
            Dim doc As Xml.XmlDocument = New Xml.XmlDocument()
            ' The same two-step load as the day-book reader. If the temp-file load also fails, the
            ' outer catch below ends the progress indicator and no rows are added.
            Try
                doc.Load(New StringReader(RSeponseForTallyRequest))
            Catch ex As Exception
                GetNewXMLFile(RSeponseForTallyRequest)
                doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            Try
                RSeponseForTallyRequest = RSeponseForTallyRequest.Replace("&amp:", "&")
            Catch ex As Exception
            End Try

            ' Matches only the root element, so the loop body below runs at most once and reads
            ' direct DSP children of the root.
            Dim nodes As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim DARALLVoucherDate As String = Nothing
            Dim DARALLVoucherDateArray As New ArrayList
            Dim DARALLAccount As String = Nothing
            Dim DARALLAccountArray As New ArrayList
            Dim DARALLVchType As String = Nothing
            Dim DARALLVchTypeArray As New ArrayList
            Dim DARALLVchNumber As String = Nothing
            Dim DARALLVchNumberArray As New ArrayList
            Dim DARALLAmount As String = Nothing
            Dim DARALLAmountArray As New ArrayList

            Dim DARALLCRAmount As String = Nothing
            Dim DARALLCRAmountArray As New ArrayList
            Dim DARALLNarration As String = Nothing
            Dim DARALLNarrationArray As New ArrayList


            ' Each DSP field is collected into its own list in document order. Row j later takes
            ' the j-th item of every list, so the fields line up only when every list has one item
            ' per transaction. Empty elements are stored as "-" to keep their slot.
            For Each node As Xml.XmlNode In nodes
                Dim i As Integer = 0
                ' The date list sets the number of rows. Later lists shorter than it leave blank
                ' cells, and longer ones have their extra items ignored.
                Dim everyenvelope As Xml.XmlNodeList = node.SelectNodes("DSPVCHDATE")
                For Each node1 As Xml.XmlNode In everyenvelope

                    Try
                        If Not node1.InnerText = "" Then
                            DARALLVoucherDate = node1.InnerText
                        Else
                            DARALLVoucherDate = "-"
                        End If
                        DARALLVoucherDateArray.Add(DARALLVoucherDate)
                    Catch ex As Exception
                    End Try
                Next

                Dim everyenvelopeAC As Xml.XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                For Each node2 As Xml.XmlNode In everyenvelopeAC
                    Try
                        DARALLAccount = node2.InnerText
                        DARALLAccountArray.Add(DARALLAccount)
                    Catch ex As Exception
                    End Try
                Next

                Dim everyenvelopeVT As Xml.XmlNodeList = node.SelectNodes("DSPVCHTYPE")
                For Each node3 As Xml.XmlNode In everyenvelopeVT
                    Try
                        If Not node3.InnerText = "" Then
                            DARALLVchType = node3.InnerText
                        Else
                            DARALLVchType = "-"
                        End If
                        DARALLVchTypeArray.Add(DARALLVchType)
                    Catch ex As Exception
                    End Try
                Next

                Dim everyenvelopeVN As Xml.XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")
                For Each node4 As Xml.XmlNode In everyenvelopeVN
                    Try
                        If Not node4.InnerText = "" Then
                            DARALLVchNumber = node4.InnerText
                            ' Drops the first six characters, trims, and drops the last one:
                            ' "ABCDEF 123)" becomes " 123)", then "123)", then "123". A value too
                            ' short for Remove throws, adds nothing, and moves the later numbers
                            ' up one row.
                            DARALLVchNumber = DARALLVchNumber.Remove(0, 6)
                            DARALLVchNumber = DARALLVchNumber.Trim.Remove(DARALLVchNumber.Trim.Length - 1)
                        Else
                            DARALLVchNumber = "-"
                        End If
                        DARALLVchNumberArray.Add(DARALLVchNumber)
                    Catch ex As Exception
                    End Try
                Next

                Dim everyenvelopeDRAMT As Xml.XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                For Each node5 As Xml.XmlNode In everyenvelopeDRAMT
                    Try
                        DARALLAmount = node5.InnerText
                        ' Debit amounts lose every minus sign; credit amounts below are stored as
                        ' received.
                        DARALLAmount = DARALLAmount.Replace("-", "")
                        DARALLAmountArray.Add(DARALLAmount)
                    Catch ex As Exception
                    End Try
                Next

                ' Credit values are kept unchanged, unlike the debit list above.
                Dim everyenvelopeCRAMT As Xml.XmlNodeList = node.SelectNodes("DSPVCHCRAMT")
                For Each node5 As Xml.XmlNode In everyenvelopeCRAMT
                    Try
                        DARALLCRAmount = node5.InnerText
                        DARALLCRAmountArray.Add(DARALLCRAmount)
                    Catch ex As Exception
                    End Try
                Next

                Try
                    ' If SelectNodes itself throws, a single "-" is stored so the narration list
                    ' is not left empty.
                    Dim everyenvelopeNarration As Xml.XmlNodeList = node.SelectNodes("VCHLEDNARREXPLOSION")
                    For Each node7 As Xml.XmlNode In everyenvelopeNarration

                        Try
                            If Not node7.InnerText = "" Then
                                DARALLNarration = node7.InnerText
                            Else
                                DARALLNarration = "-"
                            End If
                            DARALLNarrationArray.Add(DARALLNarration)
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    ' This fallback adds only one slot, not one per transaction.
                    DARALLNarration = "-"
                    DARALLNarrationArray.Add(DARALLNarration)
                End Try

                ' One row per date element. Each cell gets its own Try, so a list shorter than the
                ' date list makes Item(j) throw and leaves just that cell blank.
                Dim ilast As Integer = everyenvelope.Count - 1
                For j As Integer = 0 To ilast
                    DGV_Display.Rows.Add()
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = DARALLVoucherDateArray.Item(j)
                    Catch ex As Exception
                    End Try
                    Try
                    Catch ex As Exception
                    End Try
                    Try
                        ' The account name fills column 1, so this layout matches the day-book
                        ' grid until the columns are removed.
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DARALLAccountArray.Item(j)
                    Catch ex As Exception
                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVchTypeArray.Item(j)
                    Catch ex As Exception
                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVchNumberArray.Item(j)
                    Catch ex As Exception
                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = DARALLAmountArray.Item(j)
                    Catch ex As Exception
                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = DARALLCRAmountArray.Item(j)
                    Catch ex As Exception
                    End Try
                    Try
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = DARALLNarrationArray.Item(j)
                    Catch ex As Exception
                    End Try

                Next
            Next

        Catch ex As Exception
            EndProgressBar()
        End Try

        SheetName2Display = "LedgerwiseTrans"

        ' Column 6 is removed before column 3 so that index 3 still points at the voucher-number
        ' column. Removing 3 first would shift narration to index 5. The export then writes the
        ' five remaining columns.
        DGV_Display.Columns.RemoveAt(6)
        DGV_Display.Columns.RemoveAt(3)

        DGV_PreviewResult.Visible = False
        RTxtBox_ResponseFromAIAgent.Visible = False
        DGV_Display.Visible = True
    End Sub


    ''' <summary>
    ''' Register reader. It chooses the sheet name from the voucher-type ID in the request, fetches
    ''' and parses the response, and flattens every voucher into one row per ledger or allocation
    ''' entry. Unlike the day-book reader it has no payroll or Attendance handling. A parse failure
    ''' shows the error and leaves the method.
    ''' </summary>
    Private Sub ReadXMLResponse4Registers()
        ' Alerts and screen updating stay off for the whole fetch and are turned back on whichever
        ' way the method ends.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        STartProgressBar()

        ' Checked in order, and the first ID found in the request wins. A request with none of
        ' these IDs leaves SheetName2Display unchanged.
        If AIXMLRequest.Contains("<ID>Sales Vouchers</ID>") = True Then
            SheetName2Display = "SalesRegister"
        ElseIf AIXMLRequest.Contains("<ID>Purchase Vouchers</ID>") = True Then
            SheetName2Display = "PurchaseRegister"
        ElseIf AIXMLRequest.Contains("<ID>Contra Vouchers</ID>") = True Then
            SheetName2Display = "ContraRegister"
        ElseIf AIXMLRequest.Contains("<ID>Credit Note Vouchers</ID>") = True Then
            SheetName2Display = "CrNoteRegister"
        ElseIf AIXMLRequest.Contains("<ID>Debit Note Vouchers</ID>") = True Then
            SheetName2Display = "DrNoteRegister"
        ElseIf AIXMLRequest.Contains("<ID>Journal Vouchers</ID>") = True Then
            SheetName2Display = "JournalRegister"
        ElseIf AIXMLRequest.Contains("<ID>Payment Vouchers</ID>") = True Then
            SheetName2Display = "PaymentRegister"
        ElseIf AIXMLRequest.Contains("<ID>Receipt Vouchers</ID>") = True Then
            SheetName2Display = "ReceiptRegister"
        End If


        Dim RSeponseForTallyRequest As String = Nothing

        RequestXML = AIXMLRequest
        Try
            RSeponseForTallyRequest = Nothing
            ' A failure here goes to the catch below, which restores both Excel settings before it
            ' shows the message and leaves.
            RSeponseForTallyRequest = Response_TallyRequest()
            Try
                RSeponseForTallyRequest = RSeponseForTallyRequest.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Both Excel settings turned off at the start are restored before leaving, so Excel is
            ' not left with alerts and screen updates off.
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            System.Windows.Forms.MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        ' An empty or missing response skips parsing, the grid is never shown, and only the Excel
        ' settings are restored at the end.
        If RSeponseForTallyRequest = Nothing Then
            EndProgressBar()
        Else
            Try
                Dim input As String = RSeponseForTallyRequest
                Dim pattern1 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim substitution As String = ""
                Dim result1 As String = pattern1.Replace(input, substitution)
                RSeponseForTallyRequest = result1
            Catch ex As Exception

            End Try

            Try
                RSeponseForTallyRequest = RSeponseForTallyRequest.Replace(ChrW(&H5), " ")
            Catch ex As Exception

            End Try


            Try

                '---------------Parse XML This Script--------------------------
                Dim doc As Xml.XmlDocument = New Xml.XmlDocument()
                Try
                    doc.Load(New StringReader(RSeponseForTallyRequest))
                Catch ex As Exception
                    GetNewXMLFile(RSeponseForTallyRequest)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' Vouchers here are read from a message path under DATA instead of the COLLECTION
                ' path the day-book reader uses.
                Dim nodes As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")

                ' Each voucher first gets a header row, and each entry from the three lists below
                ' then fills or adds rows.
                For Each node As Xml.XmlNode In nodes
                    Dim DARALLVoucherDate As String = Nothing
                    Dim DARALLVoucherType As String = Nothing
                    Dim DARALLVoucherNumber As String = Nothing
                    Dim DARALLNARRATION As String = Nothing
                    Dim PreferedVoucherDate As String = Nothing
                    Try
                        ' Each field has its own Try, so a missing DATE does not stop the type or
                        ' number being read. Missing fields stay Nothing here rather than "".
                        DARALLVoucherDate = node.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        DARALLVoucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        DARALLVoucherNumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        DARALLNARRATION = node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ' A missing DATE stays Nothing and skips this block without an exception,
                        ' leaving the date cell empty.
                        If DARALLVoucherDate IsNot Nothing AndAlso DARALLVoucherDate <> "" Then
                            PreferedVoucherDate = Format(Date.Parse(DARALLVoucherDate.Substring(6, 2) & "/" & DARALLVoucherDate.Substring(4, 2) & "/" & DARALLVoucherDate.Substring(0, 4)))
                            PreferedVoucherDate = DARALLVoucherDate.Substring(6, 2) & " " & getMonthName(DARALLVoucherDate.Substring(4, 2)) & " " & DARALLVoucherDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' A DATE shorter than 8 characters throws again inside this catch. That
                        ' ends parsing through the outer catch, which shows the message and leaves
                        ' the method without deleting the temp file or showing the grid.
                        PreferedVoucherDate = DARALLVoucherDate.Substring(6, 2) & " " & getMonthName(DARALLVoucherDate.Substring(4, 2)) & " " & DARALLVoucherDate.Substring(0, 4)
                    End Try

                    ' No Refresh is called before adding rows here, unlike the day-book reader.
                    DGV_Display.Rows.Add()
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = DARALLNARRATION

                    ' rowIndex is shared by all three lists below, so only the first entry of the
                    ' whole voucher fills the header row.
                    Dim rowIndex As Integer = 0
                    Try
                        ' This reader reads ALLLEDGERENTRIES.LIST before LEDGERENTRIES.LIST, the
                        ' reverse of the day-book order, so the header row takes its ledger from
                        ' the all-ledger list when that list has entries.
                        Dim LedgerEntriesNodes As Xml.XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each ledgerNode As Xml.XmlNode In LedgerEntriesNodes
                            If rowIndex = 0 Then
                                'first entry
                                Dim ledgername As String = ""
                                Dim amount As String = ""
                                Try
                                    ledgername = ledgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = ledgerNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount
                                    End If
                                End If
                            Else
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                                Dim ledgername As String = ""
                                Dim amount As String = ""
                                Try
                                    ledgername = ledgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = ledgerNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount
                                    End If
                                End If
                            End If
                            rowIndex += 1
                        Next
                    Catch ex As Exception
                    End Try

                    Try
                        ' Plain ledger entries only fill the header row when ALLLEDGERENTRIES.LIST
                        ' was empty, because rowIndex carries over.
                        Dim EmployeeEntriesNodes As Xml.XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        For Each CatEmployeeEntriesNode As Xml.XmlNode In EmployeeEntriesNodes
                            If rowIndex = 0 Then
                                'first entry
                                Dim ledgername As String = ""
                                Dim amount As String = ""
                                Try
                                    ledgername = CatEmployeeEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = CatEmployeeEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                    End If
                                End If
                            Else
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                                Dim ledgername As String = ""
                                Dim amount As String = ""
                                Try
                                    ledgername = CatEmployeeEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = CatEmployeeEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                    End If
                                End If

                            End If
                            rowIndex += 1
                        Next
                    Catch ex As Exception
                    End Try

                    Try
                        ' Inventory accounting allocations are read last and only take the header
                        ' row if both ledger lists were empty.
                        Dim EmployeeEntriesNodes As Xml.XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each CatEmployeeEntriesNode As Xml.XmlNode In EmployeeEntriesNodes
                            If rowIndex = 0 Then
                                'first entry
                                Dim ledgername As String = ""
                                Dim amount As String = ""
                                Try
                                    ledgername = CatEmployeeEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = CatEmployeeEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                    End If
                                End If
                            Else
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = PreferedVoucherDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = DARALLVoucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DARALLVoucherNumber
                                Dim ledgername As String = ""
                                Dim amount As String = ""
                                Try
                                    ledgername = CatEmployeeEntriesNode.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = CatEmployeeEntriesNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledgername
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = spstring(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim spstring() As String = amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = spstring(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amount.Replace("-", "")
                                    End If
                                End If

                            End If
                            rowIndex += 1
                        Next
                    Catch ex As Exception
                    End Try
                Next

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            ' The same digits-and-dots filter as the day-book reader is applied to columns 4 and 5
            ' of every row.
            Try
                For i = 0 To DGV_Display.Rows.Count - 1
                    If Not DGV_Display.Rows(i).Cells(4).Value Is Nothing Then
                        DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                        Dim dgvcstr As String = DGV_Display.Rows(i).Cells(4).Value
                        If dgvcstr <> Nothing Then
                            For Each k As Char In dgvcstr
                                Select Case k
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case "."
                                    Case "0"
                                    Case Else
                                        dgvcstr = dgvcstr.Replace(k, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display.Rows(i).Cells(4).Value = dgvcstr
                    End If
                    If Not DGV_Display.Rows(i).Cells(5).Value Is Nothing Then
                        Dim dgvcstr As String = DGV_Display.Rows(i).Cells(5).Value
                        If dgvcstr <> Nothing Then
                            For Each k As Char In dgvcstr
                                Select Case k
                                    Case "1"
                                    Case "2"
                                    Case "3"
                                    Case "4"
                                    Case "5"
                                    Case "6"
                                    Case "7"
                                    Case "8"
                                    Case "9"
                                    Case "."
                                    Case "0"
                                    Case Else
                                        dgvcstr = dgvcstr.Replace(k, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display.Rows(i).Cells(5).Value = dgvcstr
                    End If
                Next
            Catch ex As Exception
            End Try
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            EndProgressBar()

            ' The temp file is written only when the in-memory parse failed, and is deleted once
            ' parsing has finished.
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                Else
                End If
            Catch ex As Exception
            End Try

            DGV_PreviewResult.Visible = False
            RTxtBox_ResponseFromAIAgent.Visible = False
            DGV_Display.Visible = True

        End If
        ' Reached on the normal path and on the empty-response path, and restores both settings
        ' that were turned off at the start.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Fallback for a response that XmlDocument rejected. It splits the text into lines, drops
    ''' every line holding a UDF-prefixed tag, and writes the rest to the temp file that the caller
    ''' loads. Any failure is swallowed, so no file is written and the caller's load from that path
    ''' throws.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' Deletes any earlier copy first, so a failed write cannot leave an older response
                ' to be loaded by mistake.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                Else
                End If
            Catch ex As Exception
            End Try

            ' String.Split takes the first listed separator that matches at a position, so putting
            ' vbCrLf before vbCr and vbLf turns a CR/LF pair into one break with no empty line
            ' between.
            Dim arr() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            ' Blocks the calling thread for 3000 ms before the filtered file is written.
            System.Threading.Thread.Sleep(3000)
            Try
                Dim xml_as_list As List(Of String) = New List(Of String)(arr)
                ' Walks backwards so RemoveAt never moves a line that is still waiting to be
                ' checked.
                For i As Integer = xml_as_list.Count - 1 To 0 Step -1
                    ' The whole line is dropped, including any other markup on it. A response that
                    ' arrives as one single line is removed entirely if it contains such a tag. If
                    ' a UDF prefix has no namespace declaration in scope, XmlDocument rejects the
                    ' document, and dropping these lines removes such tags.
                    If xml_as_list(i).Contains("<UDF:") Or xml_as_list(i).Contains("</UDF:") Then
                        xml_as_list.RemoveAt(i)
                    Else
                    End If
                Next

                ' Lines are written back with the platform line break, so the loaded file's line
                ' endings may differ from the response.
                System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", xml_as_list)

            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Maps a two-digit month string to its three-letter English abbreviation. "01" gives "Jan" and
    ''' "12" gives "Dec". Any other input, including "1" without the leading zero or "13", is
    ''' returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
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
        ' Reached only when no branch matched, so unknown input, and also Nothing, comes back as
        ' it was given.
        Return Num
    End Function

    ''' <summary>
    ''' Releases one COM wrapper. Setting obj to Nothing only clears this ByVal copy, not the
    ''' caller's variable.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' Clears only the local parameter; the caller's reference is untouched.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs a full garbage collection in Finally, whether or not ReleaseComObject threw.
            GC.Collect()
        End Try
    End Sub

#Region "QueryEngine.bas"

    ''' <summary>
    ''' The two checks are independent. An empty DGV_Display runs the query export; an empty
    ''' DGV_PreviewResult runs the grid export. When both are empty, the query sheet is built and
    ''' then SaveInExcel reports that no records were found. The form closes in every case, and
    ''' errors are shown in a message.
    ''' </summary>
    Private Sub Btn_ExportToExcel_Click(sender As Object, e As EventArgs) Handles Btn_ExportToExcel.Click
        Try
            ' DGV_Display has no rows in the PreviewResponse and fallback modes, because no reader
            ' ran, and also when a reader produced nothing.
            If DGV_Display.Rows.Count = 0 Then
                MasterDetailsByAIgeneratedQuery()
            End If

            ' This file never adds rows to DGV_PreviewResult, so in the reader modes this grid
            ' export always runs. SaveInExcel then checks DGV_Display for rows.
            If DGV_PreviewResult.Rows.Count = 0 Then
                SaveInExcel()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Closes the form before the progress indicator is ended, and also after SaveInExcel has
        ' already closed it.
        Me.Close()
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Runs AISQLQuery through an ODBC data source by ADO and lets an Excel QueryTable write the
    ''' recordset to a new sheet from A1. It then cleans and formats the header row, adds a filter,
    ''' and replaces the sheet with a "No Records Found" note when the first data row looks empty. A
    ''' failed connection or query shows the same not-open message and leaves without adding a
    ''' sheet.
    ''' </summary>
    Private Sub MasterDetailsByAIgeneratedQuery()
        Dim myQuery As String = Nothing

        myQuery = AISQLQuery
        Dim Conn As Object = Nothing
        Dim Rs As Object = Nothing

        Try
            Dim qTable As Excel.QueryTable
            Dim excelSheet As Excel.Worksheet
            Dim i As Integer

            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit process
                ' and an 8-byte one a 64-bit process, each needing a matching ODBC driver.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            i = 1

            Try
                Rs = CreateObject("ADODB.Recordset")
                ' These are standard ADO constants: cursor location 3 is a client-side cursor, and
                ' the Open arguments 1 and 3 request a keyset cursor with optimistic locking.
                Rs.CursorLocation = 3
                ' Appending "" turns a Nothing query into an empty command text, and ADO then
                ' fails into the catch below.
                Rs.Open(myQuery & "", Conn, 1, 3) 'Set RecordSet by executing the query
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A query that fails shows the same message as a failed connection, after the open
                ' connection is closed.
                Conn.Close()
                Conn = Nothing
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            GFName = "AIGeneratedReport"

            ' Sheets.Add makes the new sheet active, and every ActiveSheet call below relies on
            ' that to reach the report sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' ListOfSheetNames decides the final name from the base name. If renaming throws,
                ' the catch uses the base name with the current millisecond (0–999) appended.
                Dim SheetNme As String = ListOfSheetNames("AIGeneratedReport")
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNme
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "AIGeneratedReport_" & Now.Millisecond
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
                ' The QueryTable reads the open recordset directly, with the new sheet's A1 as the
                ' top-left cell of the output.
                qTable = .Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            End With

            cDs = New DataSet

            ' Refresh is what writes the rows. The recordset and connection are closed only after
            ' it, because the QueryTable reads from them during Refresh.
            qTable.Refresh

            Rs.Close()
            Rs = Nothing
            Conn.Close()
            Conn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects from A1 to the last filled cell of the header row, so the replacements
                ' below only touch column names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                ' Removes "$" and "_" anywhere in a header, for example "Ledger_Name" becomes
                ' "LedgerName".
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Selection.Replace(What:="_", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                ' Selecting row 2 before freezing keeps row 1, the headers, fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try
                Try
                    ' HormonisingColumnNames then removes every header character other than
                    ' letters, digits and underscore, and applies Comma style to Balance columns.
                    HormonisingColumnNames()
                Catch ex As Exception
                End Try

                Try
                    ' The result counts as empty when A2 to E2 are all empty. Under VB's = rules,
                    ' a cell holding 0 or an empty string also equals Nothing, so a first data row
                    ' of such values in those five cells triggers this too.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        ' The literal range covers the whole sheet, so headers and data are
                        ' cleared before the note is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

            Catch ex As Exception
                ' A formatting error ends the progress indicator and turns alerts back on; the
                ' sheet keeps whatever was written so far.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' State 1 is ADO's open state, so only objects still open are closed before the
            ' message is shown.
            If Rs IsNot Nothing AndAlso Rs.State = 1 Then Rs.Close()
            If Conn IsNot Nothing AndAlso Conn.State = 1 Then Conn.Close()
            EndProgressBar()
            MessageBox.Show("The report could not be created. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Exports DGV_Display to a new sheet placed after the active one. It writes the column headers
    ''' to row 1, pastes every grid row from row 2 through the clipboard, then sets alignment,
    ''' widths and Comma style on the amount columns. With no rows it only shows a message.
    ''' Otherwise it closes the form itself when done.
    ''' </summary>
    Private Sub SaveInExcel()
        Dim rowIndex1 As Integer
        Dim ColumnNumbers As New ArrayList

        ' An empty grid stops before any sheet is added, and the form stays open here.
        If DGV_Display.RowCount = 0 Then
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show("No Records meet the Criteria. Please verify whether Ledgernames contains extra spaces & If there remove from ledgernames in tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            ' The first argument (Before) is omitted and the active sheet is passed as After, so
            ' the new sheet goes directly after it and becomes active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                ' If renaming throws, the new sheet keeps the default name Excel gave it.
                Dim SheetNme As String = ListOfSheetNames(SheetName2Display)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNme
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' rowIndex1 counts columns here, and adding 1 converts the zero-based grid index to
            ' Excel's one-based column number.
            For rowIndex1 = 0 To (DGV_Display.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, rowIndex1 + 1) = DGV_Display.Columns(rowIndex1).HeaderText.ToString
            Next

            Try
                For Each col As DataGridViewColumn In DGV_Display.Columns
                    ' Columns whose Tag is exactly "N", "c" or "D" later get right alignment and
                    ' Comma style. A Tag of Nothing matches none of them.
                    If col.Tag = "N" Or col.Tag = "c" Or col.Tag = "D" Then
                        ColumnNumbers.Add(col.Index)
                    End If
                Next
            Catch ex As Exception
            End Try

            'Never Check Zero/Blank Cells
            'Format Entire Report Cell Alignment & Font
            Dim WorkingSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missingValue As Object = System.Reflection.Missing.Value
            Dim TempSheet As Object = WorkingSheet
            TempSheet.Range("A1", missingValue).EntireRow.Font.Bold = True

            ' Header text is left out of the copy because row 1 already holds it.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            ' The grid's Unicode text is tab-separated by column and line-separated by row, so
            ' pasting it spreads the values into separate cells. This overwrites the user's
            ' clipboard until it is cleared below.
            Dim dataObj As String = TryCast(DGV_Display.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
            ' The target starts at A2, and its last row is RowCount + 1 because row 1 holds the
            ' headers: 10 grid rows fill rows 2 to 11.
            TempSheet.Range(("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1)), missingValue).Select()
            TempSheet.Paste()
            ' Clear Clipboard and Excel selection. 
            Clipboard.Clear()
            TempSheet = Nothing
            ' Releases the COM wrapper held through WorkingSheet. The code after it reaches the
            ' sheet again through Application.ActiveSheet.
            releaseObject1(WorkingSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Any column that autofit made wider than 80 is capped at 80 with wrapped text, so
            ' long narrations grow in height instead of width.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            Try
                ' These assignments run after the left alignment set above, and the last one wins.
                ' Columns A, D, E and F end up right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' Stored indexes are zero-based grid indexes, so adding 1 gives the Excel column.
                For columni As Integer = 0 To (ColumnNumbers.Count - 1) Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.columns(ColumnNumbers.Item(columni) + 1).select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Next
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try

            ' Columns E and F always get Comma style. In the day-book and register layouts these
            ' hold the debit and credit amounts, grid indexes 4 and 5.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Closes the form from here; Btn_ExportToExcel_Click closes it again after this
            ' returns.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Cleans the header row of the active sheet. Each header is reduced to letters, digits and
    ''' underscore, for example "Closing Balance($)" becomes "ClosingBalance". A column whose header
    ''' contains "Balance" is given Comma style first. Any error ends the pass silently.
    ''' </summary>
    Public Shared Sub HormonisingColumnNames()
        Try
            ' The width comes from UsedRange, so header cells are counted from column 1 up to the
            ' used range's column count.
            Dim TotCols As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim CounterX As Long

            For CounterX = 0 To (TotCols - 1)
                Dim ColName As String
                ' An empty header cell leaves ColName Nothing, so the Contains call below throws
                ' and the outer catch ends the pass at that column.
                ColName = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, CounterX + 1).Value

                ' The test is case-sensitive and runs on the header before it is cleaned.
                If ColName.Contains("Balance") Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, CounterX + 1).Entirecolumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                End If
                If ColName = Nothing Then
                Else
                    ' Only ASCII letters, digits and underscore survive. Spaces, symbols and
                    ' accented or other non-ASCII letters are removed.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, CounterX + 1).value = System.Text.RegularExpressions.Regex.Replace(ColName, "[^A-Za-z0-9_]", "")
                End If
            Next CounterX

            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
