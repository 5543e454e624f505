' Builds a voucher listing on a new Excel worksheet from the ledgers in
' Ary_RcptPymtsCashBankLedgers. For each ledger it escapes the name, builds an XML export request
' in RequestXML, takes the reply returned by Response_TallyRequest, cleans and parses it, and
' turns each voucher into rows of the DGV_CashDetails grid. The grid has six columns: date, ledger
' or pay head name, voucher type, voucher number, amounts whose text has a minus sign, and all
' other amounts. Payroll vouchers are merged per pay head across employees and balanced with a
' Salary Payable row. After all ledgers, the grid is pasted through the clipboard into a sheet
' placed after the active one, formatted, filtered on its last column and reduced to one Amount
' column; an empty grid gives a sheet reading No Records Found.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

#Region "Receipts and Payment of Cash & Bank Balances GENERATING WORKSHEET"
    ''' <summary>
    ''' Takes no parameters and returns nothing. Its inputs are form members: the ledger array, the
    ''' year values gReMinVal and gReMaxVal, the two radio buttons, GFName and pfFolderPath. Its
    ''' output is the new worksheet. Most steps sit in their own Try with an empty Catch, so a
    ''' failing step is skipped silently and the next step still runs.
    ''' </summary>
    Private Sub ReceiptsCashBankTransactions()
        ' Alerts and screen updating stay off for the whole run. Only the outer Catch switches
        ' them back on. The normal path, the Exit Sub on a connection error and the Exit Sub for
        ' an empty result all end with both still off.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            StartProgressBar1()
            Dim ResponseData As String = Nothing

            Dim doc As XmlDocument
            ' RequestXML is a form member rather than a local. It is cleared once here and then
            ' overwritten for each ledger. If neither radio button is checked, a ledger reuses the
            ' previous ledger's request, or Nothing for the first ledger.
            RequestXML = Nothing

            ' The grid is emptied once, before the ledger loop, and never again in this method.
            ' Rows from every ledger therefore accumulate in it and end up together on one
            ' worksheet.
            DGV_CashDetails.DataSource = Nothing
            DGV_CashDetails.Rows.Clear()
            ' Ledger is a form member, not a loop variable. It holds the escaped name of the
            ' ledger being processed and keeps the last name after the loop ends.
            For Each item In Ary_RcptPymtsCashBankLedgers
                Ledger = item.ToString

                ' The name is placed inside a quoted CHILDOF value below. Only names containing &
                ' have & escaped and their single and double quotes dropped: "R & D's" becomes "R
                ' &amp; Ds". A name without & keeps its quotes.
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
                ' Every name has < escaped, so "A<B" goes out as "A&lt;B". This step runs after
                ' the & step, so the & of the new &lt; is not escaped a second time.
                Ledger = Ledger.Replace("<", "&lt;")

                Try
                    ' Both request variants ask for the same collection, with the same ledger
                    ' filter and the same fetch list of ALLLEDGERENTRIES.LIST, PARTYNAME and
                    ' Narration. They differ only in the order of the STATICVARIABLES children:
                    ' flags come first here, and the dates come first in the Custom variant.
                    If Rb_TallyGateway.Checked = True Then


                        ' The range runs from 01/04 of the year in gReMinVal to 31/03 of the year
                        ' in gReMaxVal, each wrapped in double quotes inside its element. The
                        ' ledger name goes into CHILDOF between double quotes, which is why the
                        ' quote handling above matters.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION>" &
                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                    "<TYPE>Collection</TYPE>" &
                    "<ID>Vouchers of Party</ID></HEADER>" &
                    "<BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                    "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" &
                    "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE></STATICVARIABLES>" &
                    "<TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE>" &
                    "<CHILDOF>""" & Ledger & """</CHILDOF>" &
                "<FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH>" &
                "</COLLECTION></TDLMESSAGE></TDL>" &
                "</DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION>" &
                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                    "<TYPE>Collection</TYPE>" &
                    "<ID>Vouchers of Party</ID></HEADER>" &
                    "<BODY><DESC><STATICVARIABLES>" &
                    "<SVFROMDATE TYPE=""Date"">""01/04/" & gReMinVal & """</SVFROMDATE>" &
                    "<SVTODATE TYPE=""Date"">""31/03/" & gReMaxVal & """</SVTODATE>" &
                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" &
                    "<TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE>" &
                    "<CHILDOF>""" & Ledger & """</CHILDOF>" &
                    "<FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH>" &
                    "</COLLECTION></TDLMESSAGE></TDL>" &
                    "</DESC></BODY></ENVELOPE>"
                    End If


                    ' ResponseData is reset first. The reply is taken only from
                    ' Response_TallyRequest's return value, and that call is made after RequestXML
                    ' has been set for this ledger.
                    ResponseData = Nothing
                    ResponseData = Response_TallyRequest()

                    Try
                        ' If the reply is Nothing, Replace throws and the Catch swallows it; the
                        ' check further down then skips this ledger. Every "?" in the reply is removed,
                        ' including any inside names or narration.
                        ResponseData = ResponseData.Replace("?", "")
                    Catch ex As Exception

                    End Try

                    ' Exceptions from HttpReplace are ignored both here and at the second call
                    ' below. Neither call passes data to it or reads a result from it in this
                    ' method.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Any exception from building the request or from Response_TallyRequest ends
                    ' the whole method. The bar is stopped, a message is shown, and Exit Sub skips
                    ' the remaining ledgers, the worksheet output and the filtering at the end.
                    ' Rows already gathered for earlier ledgers are never written.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' STartProgressBar runs once per ledger after the reply is in. The skip path just
                ' below pairs it with EndProgressBar before moving to the next ledger.
                STartProgressBar()
                ' A VB string compared with Nothing is also equal to "", so an empty reply is
                ' skipped here too. Continue For skips only this ledger, so rows gathered for
                ' other ledgers are still written to a sheet.
                If ResponseData = Nothing Then
                    ' The bar is ended before Continue For, so each skipped ledger still closes
                    ' the bar it opened above.
                    EndProgressBar()
                    Continue For
                End If

                Try
                    Dim input As String = ResponseData
                    ' Encoded line breaks and &quot; are removed from the raw text before parsing,
                    ' so they never reach InnerText, and names or narration lose their double
                    ' quotes.
                    Dim replacement As String = Regex.Replace(input, "&#13;&#10;|&#10;|&#13;|&quot;", "")
                    ResponseData = replacement
                Catch ex As Exception

                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow in a document.
                    ' Each occurrence is turned into a space before parsing. If it were left in,
                    ' Load would throw and the reply would go down the file fallback instead.
                    ResponseData = ResponseData.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try


                Try
                    ' The reply is parsed from memory first. If that throws, GetNewXMLFile
                    ' receives the text and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead. That file is deleted later only when the grid has
                    ' rows. If the second Load also throws, the Catch around this block drops the
                    ' ledger with no rows.
                    doc = New XmlDocument()
                    Try
                        doc.Load(New StringReader(ResponseData))
                    Catch ex As Exception
                        GetNewXMLFile(ResponseData)
                        doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    Dim listNodes As XmlNodeList
                    ' The path is absolute, so it starts at the document root. A reply without the
                    ' ENVELOPE/BODY/DATA/COLLECTION chain gives an empty list, and the ledger adds
                    ' no rows.
                    listNodes = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    ' Each VOUCHER becomes one or more grid rows. Every row repeats the voucher's
                    ' date, type and number in columns 0, 2 and 3, and puts a name in column 1 and
                    ' an amount in column 4 or 5.
                    For Each Ledgerlist As XmlNode In listNodes
                        ' These defaults matter. A missing DATE throws at the first lookup, so
                        ' type and number are not read either and stay blank. vcDate1 then stays
                        ' Nothing, which leaves column 0 empty.
                        Dim vcDate As String = ""
                        Dim vcType As String = ""
                        Dim vcNumber As String = ""
                        Dim vcDate1 As String = Nothing

                        Try
                            vcDate = Ledgerlist.SelectSingleNode("DATE").InnerText
                            vcType = Ledgerlist.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            ' Every voucher type is listed, as in PaymentsCashBankTransactions. If
                            ' VOUCHERTYPENAME is missing, the lookup throws, the Catch below
                            ' swallows it, and the voucher is still listed with a blank type and
                            ' number.
                            vcNumber = Ledgerlist.SelectSingleNode("VOUCHERNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            ' DATE is read as yyyyMMdd: characters 6–7 are the day, 4–5 the month,
                            ' 0–3 the year. vcDate1 ends as day, getMonthName of the month digits
                            ' and year, joined by spaces, whether or not CDate succeeds; the CDate
                            ' value is overwritten. If DATE is shorter than 8 characters,
                            ' the Substring in the Catch throws as well. That exception leaves the
                            ' voucher loop, so later vouchers of this ledger are not read.
                            If vcDate IsNot Nothing AndAlso vcDate <> "" Then
                                vcDate1 = CDate(vcDate.Substring(6, 2) & "/" & vcDate.Substring(4, 2) & "/" & vcDate.Substring(0, 4))
                                vcDate1 = vcDate.Substring(6, 2) & " " & getMonthName(vcDate.Substring(4, 2)) & " " & vcDate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            vcDate1 = vcDate.Substring(6, 2) & " " & getMonthName(vcDate.Substring(4, 2)) & " " & vcDate.Substring(0, 4)
                        End Try
                        ' LCase on both sides makes the test case-insensitive, so "Payroll" and
                        ' "PAYROLL" both take this branch. This branch builds rows from pay heads
                        ' instead of ledger lines.
                        If LCase(vcType) = LCase("payroll") Then

                            ' LR_Count1 is the index the first row of this voucher will get, for
                            ' example 10 when the grid already holds rows 0–9. The pay-head
                            ' search, the Salary Payable check and the balancing sums below scan
                            ' only from this index to the end. They never touch rows of earlier
                            ' vouchers or ledgers.
                            Dim LR_Count1 As Integer = DGV_CashDetails.RowCount
                            Try
                                Try
                                    DGV_CashDetails.Refresh()
                                    ' ColumnCount is set to 6 before every Rows.Add so that the
                                    ' cell indexes 0–5 used below exist. Exceptions from these two
                                    ' lines are ignored at every such place.
                                    DGV_CashDetails.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                ' The first pay head of the first employee entry fills this row.
                                ' Every further pay head of that employee gets its own row.
                                DGV_CashDetails.Rows.Add()
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vcDate1
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vcType
                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vcNumber
                                ' Employees come from CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST. A
                                ' payroll voucher with none keeps only the row above, holding
                                ' date, type and number. Its balancing row then sums to 0 and is
                                ' removed again.
                                Dim EmployeeEntries As XmlNodeList = Ledgerlist.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                ' CM_Count counts employee entries. The first employee's pay heads
                                ' create the rows. Each pay head of any later employee is merged
                                ' into the row with the same name, or gets a new row if no row has
                                ' that name.
                                Dim CM_Count = 0
                                For Each CatEntry As XmlNode In EmployeeEntries
                                    If CM_Count = 0 Then
                                        Dim Ledgerentries As XmlNodeList = CatEntry.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim LR_Count = 0
                                        ' These two are declared outside the pay-head loop. If
                                        ' PAYHEADNAME is missing, the lookup throws and the
                                        ' previous pay head's name and amount are written again.
                                        ' If only AMOUNT is missing, the new name is paired with
                                        ' the previous amount.
                                        Dim Ledgrentries As String = ""
                                        Dim Ledgramount As String = ""
                                        For Each Ledgerentry As XmlNode In Ledgerentries
                                            If LR_Count = 0 Then
                                                Try
                                                    Ledgrentries = Ledgerentry.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries
                                                ' The side is chosen by a minus sign anywhere in the
                                                ' amount text, so "-25000" goes to column 4 as
                                                ' "25000". For text with "=", the part after the
                                                ' first "=" is used. "x = -₹ 8000" splits into "x "
                                                ' and " -₹ 8000", and removing "-₹ " leaves " 8000".
                                                ' Its leading space is stripped by the clean-up
                                                ' after the voucher loop.
                                                If Ledgramount.Contains("-") Then
                                                    If Ledgramount.Contains("=") Then
                                                        Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                                    End If
                                                Else
                                                    ' Without a minus sign the amount goes to column 5.
                                                    ' For "x = ₹ 8000", the split leaves " ₹ 8000", and
                                                    ' removing " ₹ " gives "8000". Text with no "=" is
                                                    ' stored as it stands and cleaned later.
                                                    If Ledgramount.Contains("=") Then
                                                        Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                                    End If
                                                End If
                                            Else
                                                ' The second and later pay heads of the first
                                                ' employee each start a new row that repeats the
                                                ' voucher's date, type and number.
                                                Try
                                                    DGV_CashDetails.Refresh()
                                                    DGV_CashDetails.ColumnCount = 6
                                                Catch ex As Exception

                                                End Try
                                                DGV_CashDetails.Rows.Add()
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vcDate1
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vcType
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vcNumber
                                                Try
                                                    Ledgrentries = Ledgerentry.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries

                                                If Ledgramount.Contains("-") Then
                                                    If Ledgramount.Contains("=") Then
                                                        Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                                    End If
                                                Else
                                                    If Ledgramount.Contains("=") Then
                                                        Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                                    End If
                                                End If
                                            End If
                                            LR_Count = LR_Count + 1
                                        Next
                                    Else
                                        Dim Ledgerentries As XmlNodeList = CatEntry.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim LR_Count = 0
                                        Dim Ledgrentries As String = ""
                                        Dim Ledgramount As String = ""
                                        ' For every employee after the first, each pay head is
                                        ' looked up by name in column 1 among this voucher's rows.
                                        For Each Ledgerentry As XmlNode In Ledgerentries
                                            Try
                                                Ledgrentries = Ledgerentry.SelectSingleNode("PAYHEADNAME").InnerText
                                                Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            Dim match As Boolean = False
                                            Dim k = 0
                                            ' The search stops at the first row whose column 1
                                            ' equals the name. If no row matches, match ends False
                                            ' and a new row is added below. k is used only when a
                                            ' match was found.
                                            For i As Integer = LR_Count1 To DGV_CashDetails.RowCount - 1
                                                If DGV_CashDetails.Rows(i).Cells(1).Value = Ledgrentries Then
                                                    match = True
                                                    k = i
                                                    Exit For
                                                Else
                                                    match = False
                                                End If
                                            Next
                                            If match = True Then
                                                ' Amounts are added onto the matched row. Suppose
                                                ' the first employee wrote "30000" for Basic in
                                                ' column 4 and a second employee brings "-20000".
                                                ' The minus sign is removed and column 4 becomes
                                                ' 50000 as a Decimal. A matched row receives amounts
                                                ' in both columns when the employees' signs differ.
                                                If Ledgramount.Contains("-") Then
                                                    If Ledgramount.Contains("=") Then
                                                        Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                        ' CDec keeps the fractional part, so "8000.50"
                                                        ' adds 8000.50.
                                                        ' An empty cell counts as 0, but an empty
                                                        ' or non-numeric amount string throws, and the Catch
                                                        ' around the payroll block drops the rest of this
                                                        ' voucher.
                                                        DGV_CashDetails.Rows(k).Cells(4).Value = CDec(DGV_CashDetails.Rows(k).Cells(4).Value) + CDec(LR_entries(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_CashDetails.Rows(k).Cells(4).Value = CDec(DGV_CashDetails.Rows(k).Cells(4).Value) + CDec(Ledgramount.Replace("-", ""))
                                                    End If
                                                Else
                                                    If Ledgramount.Contains("=") Then
                                                        Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                        DGV_CashDetails.Rows(k).Cells(5).Value = CDec(DGV_CashDetails.Rows(k).Cells(5).Value) + CDec(LR_entries(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_CashDetails.Rows(k).Cells(5).Value = CDec(DGV_CashDetails.Rows(k).Cells(5).Value) + CDec(Ledgramount)
                                                    End If
                                                End If
                                            Else
                                                Try
                                                    DGV_CashDetails.Refresh()
                                                    DGV_CashDetails.ColumnCount = 6
                                                Catch ex As Exception

                                                End Try
                                                ' An unmatched pay head of a later employee gets a
                                                ' new row. Employees after it can merge into that
                                                ' row too, because the search above runs to the
                                                ' current end of the grid.
                                                DGV_CashDetails.Rows.Add()
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vcDate1
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vcType
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vcNumber
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries
                                                If Ledgramount.Contains("-") Then
                                                    If Ledgramount.Contains("=") Then
                                                        Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                                    End If
                                                Else
                                                    If Ledgramount.Contains("=") Then
                                                        Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                                    End If
                                                End If
                                            End If

                                        Next
                                    End If

                                    CM_Count = CM_Count + 1
                                Next

                                ' LCase makes this check case-insensitive. If any row of this
                                ' voucher already carries the name Salary Payable, no balancing
                                ' row is added.
                                Dim Salaryfound As Boolean = False
                                For i As Integer = LR_Count1 To DGV_CashDetails.RowCount - 1
                                    If LCase(DGV_CashDetails.Rows(i).Cells(1).Value) = LCase("Salary Payable") Then
                                        Salaryfound = True
                                        Exit For
                                    End If
                                Next

                                ' The balancing row is added before the sums, so the loop below
                                ' also reads the row's own empty amount cells, which count as 0.
                                ' If any amount cell of this voucher holds text that CDec cannot
                                ' read, the Catch leaves the new row with date, type and number
                                ' only.
                                If Salaryfound = False Then
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vcDate1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vcType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vcNumber

                                    Dim sumComma As Decimal = 0.0
                                    Dim sumCredit As Decimal = 0.0
                                    For i As Integer = LR_Count1 To DGV_CashDetails.RowCount - 1
                                        sumComma = sumComma + CDec(DGV_CashDetails.Rows(i).Cells(4).Value)
                                        sumCredit = sumCredit + CDec(DGV_CashDetails.Rows(i).Cells(5).Value)
                                    Next
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' The balance goes to column 5. With column 4 totalling
                                    ' 50000 and column 5 totalling 42000 it is 8000; equal totals
                                    ' give 0 and the row is removed. A negative balance goes to
                                    ' column 4 as a positive amount, so -8000 becomes a debit of 8000.
                                    If sumComma - sumCredit < 0 Then
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = sumCredit - sumComma
                                    Else
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = sumComma - sumCredit
                                    End If
                                    If sumComma - sumCredit = 0 Then
                                        DGV_CashDetails.Rows.RemoveAt(DGV_CashDetails.RowCount - 1)
                                    End If
                                End If


                            Catch ex As Exception

                            End Try
                        Else

                            ' Vouchers of every other type are listed with one row per ledger
                            ' line. The row added here is filled by the very first line found in
                            ' any of the three lists below.
                            Try
                                DGV_CashDetails.Refresh()
                                DGV_CashDetails.ColumnCount = 6
                            Catch ex As Exception

                            End Try
                            DGV_CashDetails.Rows.Add()
                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vcDate1
                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vcType
                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vcNumber

                            ' LR_Count is shared by all three lists, read in order:
                            ' LEDGERENTRIES.LIST, then ALLLEDGERENTRIES.LIST, then
                            ' ACCOUNTINGALLOCATIONS.LIST under each ALLINVENTORYENTRIES.LIST. Only
                            ' the first line overall fills the row added above; every later line,
                            ' in any list, adds its own row. A voucher with no lines keeps one row
                            ' with no name or amount.
                            Dim ledgerEntries As XmlNodeList = Ledgerlist.SelectNodes("LEDGERENTRIES.LIST")
                            Dim LR_Count = 0
                            For Each Ledgerentry As XmlNode In ledgerEntries
                                If LR_Count = 0 Then
                                    ' Name and amount are declared with an initializer inside the
                                    ' loop, so each line starts from "". A missing LEDGERNAME
                                    ' therefore leaves both cells blank rather than repeating the
                                    ' previous line; with an empty amount, column 5 is set to "".
                                    Dim Ledgrentries As String = ""
                                    Dim Ledgramount As String = ""
                                    Try
                                        Ledgrentries = Ledgerentry.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries
                                    If Ledgramount.Contains("-") Then
                                        If Ledgramount.Contains("=") Then
                                            Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                        End If
                                    Else
                                        If Ledgramount.Contains("=") Then
                                            Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashDetails.Refresh()
                                        DGV_CashDetails.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows.Add()
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vcDate1
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vcType
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vcNumber
                                    Dim Ledgrentries As String = ""
                                    Dim Ledgramount As String = ""
                                    Try
                                        Ledgrentries = Ledgerentry.SelectSingleNode("LEDGERNAME").InnerText
                                        Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries
                                    If Ledgramount.Contains("-") Then
                                        If Ledgramount.Contains("=") Then
                                            Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                        End If
                                    Else
                                        If Ledgramount.Contains("=") Then
                                            Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                        End If
                                    End If
                                End If
                                LR_Count = LR_Count + 1
                            Next
                            ' Each of the last two lists has its own Try, so an exception stops
                            ' only that list. Rows already added stay in the grid.
                            Try

                                Dim ledgerEntries1 As XmlNodeList = Ledgerlist.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each Ledgerentry As XmlNode In ledgerEntries1
                                    If LR_Count = 0 Then
                                        Dim Ledgrentries As String = ""
                                        Dim Ledgramount As String = ""
                                        Try
                                            Ledgrentries = Ledgerentry.SelectSingleNode("LEDGERNAME").InnerText
                                            Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries
                                        If Ledgramount.Contains("-") Then
                                            If Ledgramount.Contains("=") Then
                                                Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                            End If
                                        Else
                                            If Ledgramount.Contains("=") Then
                                                Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_CashDetails.Refresh()
                                            DGV_CashDetails.ColumnCount = 6
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows.Add()
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vcDate1
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vcType
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vcNumber
                                        Dim Ledgrentries As String = ""
                                        Dim Ledgramount As String = ""
                                        Try
                                            Ledgrentries = Ledgerentry.SelectSingleNode("LEDGERNAME").InnerText
                                            Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries
                                        If Ledgramount.Contains("-") Then
                                            If Ledgramount.Contains("=") Then
                                                Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                            End If
                                        Else
                                            If Ledgramount.Contains("=") Then
                                                Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                            End If
                                        End If
                                    End If
                                    LR_Count = LR_Count + 1
                                Next
                            Catch ex As Exception

                            End Try

                            Try

                                ' Lines under each inventory entry get the same LEDGERNAME and
                                ' AMOUNT handling and continue the same LR_Count, so they never
                                ' refill the first row when earlier lists had lines.
                                Dim ledgerEntries1 As XmlNodeList = Ledgerlist.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each Ledgerentry As XmlNode In ledgerEntries1
                                    If LR_Count = 0 Then
                                        Dim Ledgrentries As String = ""
                                        Dim Ledgramount As String = ""
                                        Try
                                            Ledgrentries = Ledgerentry.SelectSingleNode("LEDGERNAME").InnerText
                                            Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries
                                        If Ledgramount.Contains("-") Then
                                            If Ledgramount.Contains("=") Then
                                                Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                            End If
                                        Else
                                            If Ledgramount.Contains("=") Then
                                                Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_CashDetails.Refresh()
                                            DGV_CashDetails.ColumnCount = 6
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows.Add()
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(0).Value = vcDate1
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(2).Value = vcType
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(3).Value = vcNumber
                                        Dim Ledgrentries As String = ""
                                        Dim Ledgramount As String = ""
                                        Try
                                            Ledgrentries = Ledgerentry.SelectSingleNode("LEDGERNAME").InnerText
                                            Ledgramount = Ledgerentry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(1).Value = Ledgrentries
                                        If Ledgramount.Contains("-") Then
                                            If Ledgramount.Contains("=") Then
                                                Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = LR_entries(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(4).Value = Ledgramount.Replace("-", "")
                                            End If
                                        Else
                                            If Ledgramount.Contains("=") Then
                                                Dim LR_entries As String() = Ledgramount.Split({"="}, StringSplitOptions.None)
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = LR_entries(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashDetails.Rows(DGV_CashDetails.RowCount - 1).Cells(5).Value = Ledgramount
                                            End If
                                        End If
                                    End If
                                    LR_Count = LR_Count + 1
                                Next
                            Catch ex As Exception

                            End Try

                        End If


                    Next
                Catch ex As Exception

                End Try

                ' This clean-up runs after each ledger over every row in the grid, so rows of
                ' earlier ledgers are passed again without change. Column 4 first loses its minus
                ' signs; then both columns keep only digits and dots. " 8000" becomes "8000", and
                ' "1,25,000.00" becomes "125000.00". Decimal totals from the merges and the
                ' balancing row are turned back into text here. An exception stops the pass for
                ' the remaining rows.
                Try
                    For g As Integer = 0 To DGV_CashDetails.Rows.Count - 1
                        If DGV_CashDetails.Rows(g).Cells(4).Value IsNot Nothing Then
                            Dim strToCheck As String = DGV_CashDetails.Rows(g).Cells(4).Value.ToString()
                            DGV_CashDetails.Rows(g).Cells(4).Value = strToCheck.Replace("-", "")


                            Dim sToCheck As String = DGV_CashDetails.Rows(g).Cells(4).Value
                            If sToCheck IsNot Nothing AndAlso sToCheck <> "" Then
                                ' The loop walks the string as it was when the loop began, while
                                ' sToCheck is replaced. Each Replace removes every copy of that
                                ' character at once, so later repeats of the same character find
                                ' nothing left to remove.
                                For Each c As Char In sToCheck
                                    If (c < "0"c OrElse c > "9"c) AndAlso c <> "."c Then
                                        sToCheck = sToCheck.Replace(c, String.Empty)
                                    End If
                                Next
                            End If
                            DGV_CashDetails.Rows(g).Cells(4).Value = sToCheck
                        End If

                        If DGV_CashDetails.Rows(g).Cells(5).Value IsNot Nothing Then
                            Dim sToCheck As String = DGV_CashDetails.Rows(g).Cells(5).Value
                            If sToCheck IsNot Nothing AndAlso sToCheck <> "" Then
                                For Each c As Char In sToCheck
                                    If (c < "0"c OrElse c > "9"c) AndAlso c <> "."c Then
                                        sToCheck = sToCheck.Replace(c, String.Empty)
                                    End If
                                Next
                            End If
                            DGV_CashDetails.Rows(g).Cells(5).Value = sToCheck
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' Right alignment here affects only the grid display and is set again for each
                ' ledger. The worksheet gets its own alignment further down.
                DGV_CashDetails.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_CashDetails.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Next

            ' The count covers rows from every ledger. One ledger with rows is enough to take the
            ' worksheet branch.
            If DGV_CashDetails.RowCount = 0 Then
                EndProgressBar()
                Try
#Disable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
                    ' The new sheet is inserted right after the active one and becomes the active
                    ' sheet. Every later ActiveSheet reference in this method therefore means the
                    ' new sheet.
                    Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
#Enable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
                    Dim SheetName3 = GFName
                    Try
                        ' If the lookup or the rename throws, the sheet keeps the name Excel gave
                        ' it. This branch has no fallback name.
                        SheetFileName = ListOfSheetNames(SheetName3)
                        Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + SheetFileName
                    Catch ex As Exception

                    End Try
                    ' The whole sheet range is selected and cleared, so Selection.Font.Bold makes
                    ' every cell bold, not only A1 with its message.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                ' Exit Sub leaves before Add_Filter, the column F filter and the final
                ' EndProgressBar. That is why EndProgressBar is called at the start of this
                ' branch. test_Db.XML is not deleted on this path.
                Exit Sub

            Else

#Disable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
                Dim NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
#Enable Warning BC42016 ' Conversion from 'String' to 'Object' is implied.
                Dim SheetName As String = GFName
                Try
                    ' On success, SheetFileName and Org_SheetName take the sheet's name as read
                    ' back from Excel. If the lookup or the rename throws, the Catch tries "Vch_"
                    ' plus SheetFileName plus the current second, so "Cash" at second 7 gives
                    ' "Vch_Cash7". SheetFileName holds whatever it last held. The retry has no Try
                    ' of its own, so a second failure goes to the outer Catch and no data is
                    ' written.
                    SheetFileName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" + SheetFileName

                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_SheetName = SheetFileName

                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName & Now.Second

                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_SheetName = SheetFileName
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets the grid's header texts. Excel counts columns from 1, hence col + 1,
                ' so grid column 0 lands in A and column 5 lands in F.
                For col As Integer = 0 To DGV_CashDetails.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_CashDetails.Columns(col).HeaderText.ToString

                Next

                Dim ThisSheet = Globals.ThisAddIn.Application.ActiveSheet
                ' Missing.Value as the second argument makes Range address A1 alone, and its
                ' entire row is made bold.
                Dim Cell = Missing.Value
                ThisSheet.Range("A1", Cell).EntireRow.Font.Bold = True
                ' The grid's cells go to the sheet through the clipboard as Unicode text, without
                ' the header row, which row 1 already holds. Whatever the user had on the
                ' clipboard is replaced and then cleared. If no text comes back, TryCast yields
                ' Nothing, SetText throws, and the outer Catch skips the rest of the formatting.
                DGV_CashDetails.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_CashDetails.SelectAll()
                Dim da As String = TryCast(DGV_CashDetails.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(da, TextDataFormat.UnicodeText)
                ' The target starts at A2 and ends one row below the grid's row count, because row
                ' 1 holds headers. + binds tighter than &, so with 40 grid rows the address ends
                ' in row 41, in the column ConvertToLetter returns for 6.
                ThisSheet.Range("A2:" & ConvertToLetter(DGV_CashDetails.ColumnCount) & DGV_CashDetails.RowCount + 1, Cell).Select()
                ThisSheet.Paste()
                Clipboard.Clear()
                ' After releaseObject1, the sheet is reached only through ActiveSheet, not through
                ' ThisSheet.
                releaseObject1(ThisSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' The used range is aligned top and left first. The header row and columns A, D, E
                ' and F are re-aligned afterwards, and the later settings win.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes the rows above it, so the header row
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Each used column is checked after autofit, starting at A because the headers
                ' begin in A1. A column wider than 80 is capped at 80 and wrapped, so long names
                ' grow in height instead of width.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next

                Try
                    ' Column A, holding the dates, is right-aligned, and so are columns D, E and
                    ' F, holding the voucher number and both amounts. Application.Cells refers to
                    ' the active sheet, which is the new one.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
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

                FreezeHeaderRow()
                Try
                    ' E:F are the two amount columns at this point. The later deletion of E shifts
                    ' F, with this style, into the column that becomes Amount.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Try
                    ' test_Db.XML exists only if a reply failed to parse in memory and went
                    ' through GetNewXMLFile. It is removed only here, in the branch that has rows.
                    If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                        System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' If HormoniseColName throws, HormoniseWorksheetName is not called, because
                    ' both share one Try.
                    HormoniseColName()

                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            End If

        Catch ex As Exception
            ' Only this Catch turns alerts and screen updating back on. After it, the filtering
            ' below still runs on whatever sheet is active.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try


        Try
            ' The steps from here on run after the rows branch and after the outer Catch, but not
            ' after either Exit Sub above.
            Add_Filter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try
        ' UsedRange.Rows.Count gives the last used row here because the used range starts in row 1
        ' with the headers, so 40 data rows give 41.
        Dim rowCount1 As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rowCount1).Select()
            ' Rows 2 to the last used row are selected first. The filter then applies to A1:F;
            ' Field 6 means column F, the grid's column 5, and the criterion "=" shows only rows
            ' whose F cell is blank. The selected rows are then deleted, with cells shifted up,
            ' while that filter is on.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$F$" & rowCount1).AutoFilter(Field:=6, Criteria1:="=")
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData lifts the filter again. It throws if no filter is active, and the Catch
            ' then skips the remaining steps. Deleting column E, the grid's column 4, moves F into
            ' E, whose header becomes "Amount". The sheet then ends with date, name, type, number
            ' and one Amount column.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

        Catch ex As Exception

        End Try
        ' This closes the bar on both the rows path and the outer-Catch path. The two early exits
        ' call EndProgressBar themselves.
        EndProgressBar()

    End Sub
#End Region

End Class
