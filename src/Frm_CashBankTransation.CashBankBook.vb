' Builds a cash and bank transaction report in Excel from ledger data fetched over XML and ODBC.
' Every ledger in Chk_Grpledger is ticked, one XML export request is sent per ledger, and each
' returned voucher is flattened into DGV_Display rows, one per ledger entry or pay-head
' allocation. Rows pile up in the grid across ledgers, are optionally given each ledger's parent
' and primary group, and have their amounts reduced to digits and points before being pasted into
' a new worksheet. When Chk_BBOBCB is ticked, opening and closing balances built with
' BalanceLedgerFilter are fetched over ADO into a helper sheet, reshaped to the report's column
' layout, appended and sorted. An optional last step saves the workbook and hands it to
' FrmNavigate.
Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.IO
Imports System.Xml
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Win32.TaskScheduler
Imports PRISAREX_GRD
Imports PRISAREX_PF
Imports T_CAAT.ExtensionMethods

Partial Public Class Frm_CashBankTransation
    Inherits Form
    ''' <summary>
    ''' Runs the whole report in one call and reads all its options from the form's check boxes and
    ''' radio buttons. It leaves early with a message when a request fails, when a ledger's response
    ''' is empty, when no rows were produced, or when the ADO connection for balances cannot be
    ''' opened. On the normal path it ends by closing and disposing the form, then optionally saving
    ''' and summarising the workbook.
    ''' </summary>
    Public Sub CashBankBook()
        ' Alerts are turned off so that sheet deletions and overwrites later in the method do not
        ' stop for confirmation. Screen updating is off so the many select and format calls do not
        ' redraw. Both settings are turned back on at the end and in the outer catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' LoadLedger runs before the tick loop, so the list it fills is the list that gets ticked.
        ' The loop then ticks every item, which makes CheckedItems the whole list for both the
        ' per-ledger loop and BalanceLedgerFilter.
        LoadLedger()
        Try
            Dim cnt As Integer
            ' With an empty list this loop and the ledger loop below do nothing, the grid stays
            ' empty, and the method ends with the "No Records meet the Criteria" message.
            For cnt = 0 To Chk_Grpledger.Items.Count - 1 Step 1
                Chk_Grpledger.SetItemChecked(cnt, True)
            Next
        Catch ex As Exception
        End Try

        ' s holds the response text of the ledger being processed and keeps the last ledger's
        ' cleaned text after the loop, where it is tested again.
        Dim s As String = Nothing
        Try

            StartProgressBar1()
            ' The grid is cleared once, before the ledger loop, so rows from each ledger are
            ' appended after those of the previous one. Later index searches that start at a saved
            ' row number depend on rows only ever being added at the end.
            RequestXML = Nothing
            DGV_Display.Rows.Clear()
            ' Each pass builds a request for one ledger, fetches and cleans the response, parses
            ' vouchers into rows, then runs the mapping and amount cleanup. Those last two walk
            ' the whole grid, so rows from earlier ledgers are processed again on every later
            ' pass.
            For Each ic In Chk_Grpledger.CheckedItems
                Ledger = ic.ToString
                ' The ledger name is spliced into the XML request, and a bare "&" would make the
                ' request malformed, so it is escaped. Double quotes are removed only from names
                ' that also contain "&", and apostrophes in them are written as entities.
                If Ledger.Contains("&") Then
                    Try
                        ' The ampersand is escaped first on purpose: if it came after the
                        ' apostrophe step, the "&" inside "&apos;" would itself become
                        ' "&amp;apos;".
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("'", "&apos;")
                        ' The name is placed inside double quotes in the CHILDOF element, so a
                        ' double quote within it would end that quoted value early.
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try

                Else
                    Ledger = Ledger
                End If


                Try
                    ' Dates are written as day/month/year with no zero padding and wrapped in
                    ' double quotes; for example day 5 of month 4 becomes "5/4/" followed by the
                    ' four-digit year. The collection asks for ledger vouchers that are children
                    ' of the quoted ledger name and fetches all ledger entries, party name and
                    ' narration for each.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE>" &
                 "<ID>Vouchers of Party</ID>" &
                 "</HEADER>" &
                 "<BODY><DESC>" &
                 "<STATICVARIABLES>" &
                 "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE>" &
                 "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE>" &
                  "<EXPLODEFLAG>Yes</EXPLODEFLAG>" &
                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                 "</STATICVARIABLES>" &
                 "<TDL>" &
                 "<TDLMESSAGE>" &
                 "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" &
                 "<TYPE>VOUCHERS:LEDGER</TYPE>" &
                 "<CHILDOF>""" & Ledger & """</CHILDOF>" &
                 "<FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH>" &
                 "</COLLECTION>" &
                 "</TDLMESSAGE>" &
                 "</TDL>" &
                 "</DESC></BODY></ENVELOPE>"
                    s = Nothing
                    ' Response_TallyRequest takes no argument; the only request text built here is
                    ' the shared RequestXML field set just above. If it throws, the catch below
                    ' shows the message and leaves the method, so rows already gathered for
                    ' earlier ledgers are never exported.
                    s = Response_TallyRequest()
                    Try
                        ' Every question mark in the response is removed, including any inside
                        ' names or narrations. If the response is Nothing, Replace throws, the
                        ' exception is swallowed, and s stays Nothing for the test below.
                        s = s.Replace("?", "")
                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' The progress bar is ended before the message box so it does not stay on
                    ' screen behind the dialog.
                    EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                STartProgressBar()
                ' For a String, VB's comparison with Nothing is also true for an empty string, so
                ' both a missing and an empty response end the whole method here, dropping rows
                ' gathered for any earlier ledger.
                If s = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If
                Try
                    Dim input As String = s
                    ' Encoded line breaks and &quot; entities are removed before parsing.
                    ' Multi-line narrations come out on one line, and quotes inside values are
                    ' dropped.
                    Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacement As String = ""
                    ' All matches are replaced in one pass, so a narration's CR LF pair is removed
                    ' as a whole before the single CR or LF alternatives could match its parts.
                    Dim result As String = pattern.Replace(input, replacement)
                    s = result
                Catch ex As Exception

                End Try
                Try
                    ' Character 5 is a control character that XML 1.0 does not allow in a
                    ' document, so it is replaced before parsing; a space rather than nothing
                    ' keeps the text on either side apart.
                    s = s.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try

                Try
                    Dim xmlDoc As New XmlDocument
                    Try
                        ' The response is parsed straight from memory first; any parse failure
                        ' falls through to the file-based load below.
                        xmlDoc.Load(New StringReader(s))
                    Catch ex As Exception
                        GetNewXMLFile(s)
                        ' The fallback reads test_Db.XML under pfFolderPath after GetNewXMLFile is
                        ' called with the response; the report deletes that file once the sheet
                        ' has been built. If this load also fails, the catch enclosing the voucher
                        ' parsing ends it for this ledger.
                        xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try


                    ' The XPath is absolute, so it is evaluated from the document root; a response
                    ' of any other shape gives an empty list and adds no rows for this ledger.
                    Dim xNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each xNode As XmlNode In xNodes
                        Dim VDate As String = ""
                        Dim VType As String = ""
                        Dim VNo As String = ""
                        Dim partyname As String = ""
                        Dim Narrations As String = Nothing
                        Dim outtputdate As String = Nothing
                        ' Starts as "NO" so that a voucher without an ISOPTIONAL element keeps its
                        ' number without the "(Optional)" prefix.
                        Dim voucheroption As String = "NO"
                        ' The four reads share one Try, and SelectSingleNode returns Nothing for a
                        ' missing element, so InnerText throws and every read after it is skipped.
                        ' For example, a voucher without VOUCHERNUMBER keeps VNo empty and its
                        ' ISOPTIONAL flag is never read.
                        Try
                            VDate = xNode.SelectSingleNode("DATE").InnerText
                            VType = xNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VNo = xNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                            voucheroption = xNode.SelectSingleNode("ISOPTIONAL").InnerText
                            ' The check ignores case; with a value of "Yes" or "yes" a voucher
                            ' number "12" becomes "(Optional)12".
                            If LCase(voucheroption) = LCase("Yes") Then
                                VNo = "(Optional)" & VNo
                            End If

                        Catch ex As Exception

                        End Try
                        ' Party name and narration each have their own Try, so either one missing
                        ' leaves only that value empty and does not affect the other.
                        Try
                            partyname = xNode.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            Narrations = xNode.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            ' DATE is read as YYYYMMDD: characters 0 to 3 are the year, 4 to 5 the
                            ' month and 6 to 7 the day. VDate starts as an empty string, never
                            ' Nothing, so this test passes for every voucher. The CDate result is
                            ' replaced on the next line; it only serves as a parse attempt.
                            If VDate IsNot Nothing Or VDate <> "" Then
                                outtputdate = CDate(VDate.Substring(6, 2) & "/" & VDate.Substring(4, 2) & "/" & VDate.Substring(0, 4))
                                outtputdate = VDate.Substring(6, 2) & " " & getMonthName(VDate.Substring(4, 2)) & " " & VDate.Substring(0, 4)

                            End If

                        Catch ex As Exception
                            ' The fallback produces the same day, month name and year text as the
                            ' try path. If DATE has fewer than eight characters, Substring throws
                            ' here too, and that exception is caught by the Try around the voucher
                            ' loop, ending parsing for the rest of this ledger's vouchers.
                            outtputdate = VDate.Substring(6, 2) & " " & getMonthName(VDate.Substring(4, 2)) & " " & VDate.Substring(0, 4)
                        End Try
                        ' Payroll vouchers, matched without regard to case, keep their amounts in
                        ' employee pay-head allocations rather than ledger entries, so they take a
                        ' separate path that merges pay heads across employees.
                        If LCase(VType) = LCase("payroll") Then
                            ' RowNo is the index the voucher's first row is about to take; the
                            ' pay-head search and the Salary Payable totals below run from RowNo
                            ' to the end, which limits them to this voucher's rows.
                            Dim RowNo As Integer = DGV_Display.RowCount

                            Try
                                Try
                                    DGV_Display.Refresh()
                                    ' Every row add first sets the grid to the 11 columns, indexes
                                    ' 0 to 10, that the code writes into; setting it to the count
                                    ' it already has changes nothing, and errors from it are
                                    ' ignored.
                                    DGV_Display.ColumnCount = 11
                                Catch ex As Exception

                                End Try

                                DGV_Display.Rows.Add()
                                ' Row layout used throughout: 0 date text, 1 ledger or pay-head
                                ' name, 2 voucher type, 3 voucher number, 4 amounts that carried a
                                ' minus sign, 5 other amounts, 6 party name, 7 narration, 8
                                ' parent, 9 primary group, 10 bank transaction type.
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = outtputdate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNo
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = partyname
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Narrations
                                ''From Salary TranscationChange PAyhead Allocation To Employee Entries
                                Dim xEmployeeEntries As XmlNodeList = xNode.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim counter As Integer = 0
                                For Each xEmployeeEntry As XmlNode In xEmployeeEntries
                                    If counter = 0 Then


                                        ' The first allocation fills the row just added for the
                                        ' voucher; each later allocation of this first employee
                                        ' adds its own row.
                                        Dim PayHeadAllocations As XmlNodeList = xEmployeeEntry.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim counters As Integer = 0
                                        ' ledNames and amts are declared outside the allocation
                                        ' loop, so when a read below fails they keep the previous
                                        ' allocation's values, and that name and amount are
                                        ' written again.
                                        Dim ledNames As String = ""
                                        Dim amts As String = ""
                                        For Each PayHeadAllocation As XmlNode In PayHeadAllocations
                                            If counters = 0 Then


                                                Try
                                                    ledNames = PayHeadAllocation.SelectSingleNode("PAYHEADNAME").InnerText
                                                    amts = PayHeadAllocation.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledNames

                                                ' Sign decides the column: "-1500.00" goes to column
                                                ' 4 as "1500.00", and "2000.00" goes to column 5
                                                ' unchanged. An amount containing "=" is split, and
                                                ' only the part after the first "=" is kept.
                                                If amts.Contains("-") Then
                                                    If amts.Contains("=") Then
                                                        Dim arrsplit() As String
                                                        ' Split keeps the text between the first and second
                                                        ' "="; for "x = -₹ 500.00" arrsplit(1) is " -₹
                                                        ' 500.00", which becomes " 500.00" after the
                                                        ' replace. The leading space is removed by the digit
                                                        ' cleanup later in the ledger pass.
                                                        arrsplit = amts.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts.Replace("-", "")
                                                    End If
                                                Else
                                                    If amts.Contains("=") Then
                                                        Dim arrsplit() As String
                                                        arrsplit = amts.Split("=")
                                                        ' The positive form removes the rupee sign with the
                                                        ' spaces around it, so " ₹ 500.00" becomes "500.00".
                                                        ' A value where the sign is laid out differently
                                                        ' keeps its extra characters until the digit
                                                        ' cleanup.
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts


                                                    End If

                                                End If
                                            Else
                                                Try
                                                    DGV_Display.Refresh()
                                                    DGV_Display.ColumnCount = 11
                                                Catch ex As Exception

                                                End Try

                                                ' Rows added for later allocations repeat the date,
                                                ' type, number and party name, but the narration is
                                                ' written only on the voucher's first row.
                                                DGV_Display.Rows.Add()
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = outtputdate
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VType
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNo
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = partyname

                                                Try
                                                    ledNames = PayHeadAllocation.SelectSingleNode("PAYHEADNAME").InnerText
                                                    amts = PayHeadAllocation.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledNames

                                                If amts.Contains("-") Then
                                                    If amts.Contains("=") Then
                                                        Dim arrsplit() As String
                                                        arrsplit = amts.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts.Replace("-", "")
                                                    End If
                                                Else
                                                    If amts.Contains("=") Then
                                                        Dim arrsplit() As String
                                                        arrsplit = amts.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts


                                                    End If

                                                End If

                                            End If
                                            counters = counters + 1
                                        Next
                                    Else
                                        ' From the second employee on, no row is added up front;
                                        ' each pay head is either merged into an existing row of
                                        ' this voucher or given a new row.
                                        Dim PayHeadAllocations As XmlNodeList = xEmployeeEntry.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim counters As Integer = 0
                                        Dim ledNames As String = ""
                                        Dim amts As String = ""
                                        For Each PayHeadAllocation As XmlNode In PayHeadAllocations


                                            Try
                                                ledNames = PayHeadAllocation.SelectSingleNode("PAYHEADNAME").InnerText
                                                amts = PayHeadAllocation.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            Dim PayHeads As Boolean = False
                                            Dim Pays As Integer = 0
                                            ' The search stops at the first row from RowNo on
                                            ' whose name equals the pay head, and Pays records
                                            ' that row's index. When nothing matches, PayHeads
                                            ' ends as False and a new row is added further down.
                                            For r = RowNo To DGV_Display.RowCount - 1
                                                If DGV_Display.Rows(r).Cells(1).Value = ledNames Then
                                                    PayHeads = True
                                                    Pays = r
                                                    Exit For
                                                Else
                                                    PayHeads = False
                                                End If

                                            Next
                                            ' A sign change between employees moves the amount
                                            ' into the other column of the same row. For example,
                                            ' a row holding 2000 in column 5 that receives "-300"
                                            ' gets 300 added to its empty column 4, because CDec
                                            ' of a cell that was never set is 0.
                                            If PayHeads = True Then
                                                If amts.Contains("-") Then
                                                    If amts.Contains("=") Then
                                                        Dim arrsplit() As String
                                                        arrsplit = amts.Split("=")
                                                        ' Amounts are summed through CDec, so any fraction
                                                        ' is kept. Example: an existing 1500 plus 250.50
                                                        ' gives 1750.50. The sign rule is the same as for new rows:
                                                        ' an amount with a minus sign goes to column 4, any
                                                        ' other to column 5.
                                                        DGV_Display.Rows(Pays).Cells(4).Value = CDec(DGV_Display.Rows(Pays).Cells(4).Value) + CDec(arrsplit(1).Replace("-₹ ", ""))

                                                    Else
                                                        DGV_Display.Rows(Pays).Cells(4).Value = CDec(DGV_Display.Rows(Pays).Cells(4).Value) + CDec(amts.Replace("-", ""))
                                                    End If
                                                Else
                                                    If amts.Contains("=") Then
                                                        Dim arrsplit() As String
                                                        arrsplit = amts.Split("=")
                                                        DGV_Display.Rows(Pays).Cells(5).Value = CDec(DGV_Display.Rows(Pays).Cells(5).Value) + CDec(arrsplit(1).Replace(" ₹ ", ""))

                                                    Else
                                                        ' The plain positive form is converted whole, so a
                                                        ' value holding anything CDec cannot read throws,
                                                        ' and the catch around the payroll branch stops this
                                                        ' voucher's processing at that point.
                                                        DGV_Display.Rows(Pays).Cells(5).Value = CDec(DGV_Display.Rows(Pays).Cells(5).Value) + CDec(amts)


                                                    End If

                                                End If
                                            Else
                                                ' A pay head not yet seen in this voucher gets a new
                                                ' row with date, type, number, name and amount; the
                                                ' party name and narration are left blank on these
                                                ' rows.
                                                Try
                                                    DGV_Display.Refresh()
                                                    DGV_Display.ColumnCount = 11
                                                Catch ex As Exception

                                                End Try

                                                DGV_Display.Rows.Add()
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = outtputdate
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VType
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNo
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledNames

                                                If amts.Contains("-") Then
                                                    If amts.Contains("=") Then
                                                        Dim arrsplit() As String
                                                        arrsplit = amts.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts.Replace("-", "")
                                                    End If
                                                Else
                                                    If amts.Contains("=") Then
                                                        Dim arrsplit() As String
                                                        arrsplit = amts.Split("=")
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts


                                                    End If

                                                End If

                                            End If
                                        Next
                                    End If
                                    counter = counter + 1
                                Next

                                ' Looks for a Salary Payable row among this voucher's rows,
                                ' ignoring case; when one exists, no balancing row is added.
                                Dim salW As Boolean = False

                                For sr = RowNo To DGV_Display.RowCount - 1
                                    Select Case LCase(DGV_Display.Rows(sr).Cells(1).Value)
                                        Case LCase("Salary Payable")
                                            salW = True
                                            Exit For

                                    End Select
                                Next
                                ' Without a Salary Payable row, a balancing row is added whose
                                ' amount sits on the side that evens the voucher. For example,
                                ' column 4 totalling 5000 and column 5 totalling 45000 gives
                                ' -40000, so 40000 goes into column 4.
                                If salW = False Then
                                    Try
                                        Try
                                            DGV_Display.Refresh()
                                            DGV_Display.ColumnCount = 11
                                        Catch ex As Exception

                                        End Try

                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = outtputdate
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VType
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNo

                                        Dim DebitCalculate As Decimal = 0
                                        Dim CreditCalculate As Decimal = 0
                                        For r = RowNo To DGV_Display.RowCount - 1
                                            DebitCalculate += CDec(DGV_Display.Rows(r).Cells(4).Value)
                                            CreditCalculate += CDec(DGV_Display.Rows(r).Cells(5).Value)
                                        Next
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = "Salary Payable"
                                        ' A negative difference means column 5 is larger, so the
                                        ' gap goes to column 4; otherwise the difference is
                                        ' written to column 5.
                                        If DebitCalculate - CreditCalculate < 0 Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = CreditCalculate - DebitCalculate
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = DebitCalculate - CreditCalculate
                                        End If
                                        ' When both sides are already equal, the balancing row was
                                        ' written with 0 in column 5 and is removed again.
                                        If DebitCalculate - CreditCalculate = 0 Then
                                            DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                        End If


                                    Catch ex As Exception

                                    End Try
                                End If

                            Catch ex As Exception

                            End Try
                        Else

                            ' Every other voucher type gets one row up front carrying date, type,
                            ' number, party and narration; the first ledger entry found fills its
                            ' name and amount.
                            Try
                                DGV_Display.Refresh()
                                DGV_Display.ColumnCount = 11
                            Catch ex As Exception

                            End Try

                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = outtputdate
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VType
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNo
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = partyname
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Narrations
                            ' One counter is shared by this loop and the two that follow and is
                            ' never reset, so only the very first entry across all three lists
                            ' fills the row added above. For example, one LEDGERENTRIES entry
                            ' followed by two ALLLEDGERENTRIES entries gives three rows.
                            Dim xLedgerEntries As XmlNodeList = xNode.SelectNodes("LEDGERENTRIES.LIST")
                            Dim counter As Integer = 0
                            For Each xLedgerEntry As XmlNode In xLedgerEntries
                                If counter = 0 Then
                                    Dim ledName_ As String = ""
                                    Dim amts As String = ""
                                    Try
                                        ' ledName_ and amts are declared inside the loop, so a
                                        ' failed read leaves them empty instead of repeating an
                                        ' earlier entry's values.
                                        ledName_ = xLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        amts = xLedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledName_

                                    If amts.Contains("-") Then
                                        If amts.Contains("=") Then
                                            Dim arrsplit() As String
                                            arrsplit = amts.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts.Replace("-", "")
                                        End If
                                    Else
                                        If amts.Contains("=") Then
                                            Dim arrsplit() As String
                                            arrsplit = amts.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts


                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_Display.Refresh()
                                        DGV_Display.ColumnCount = 11
                                    Catch ex As Exception

                                    End Try

                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = outtputdate
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VType
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNo
                                    ' Later entries repeat date, type, number and party name; the
                                    ' narration stays on the voucher's first row only.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = partyname
                                    Dim ledName1 As String = ""
                                    Dim amts1 As String = ""
                                    Try
                                        ledName1 = xLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                        amts1 = xLedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledName1

                                    If amts1.Contains("-") Then
                                        If amts1.Contains("=") Then
                                            Dim arrsplit() As String
                                            arrsplit = amts1.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts1.Replace("-", "")
                                        End If
                                    Else
                                        If amts1.Contains("=") Then
                                            Dim arrsplit() As String
                                            arrsplit = amts1.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts1


                                        End If

                                    End If

                                End If
                                counter = counter + 1
                            Next

                            Try
                                ' ALLLEDGERENTRIES.LIST is the list named in the request's FETCH;
                                ' the Try around this loop means a failure here still lets the
                                ' inventory loop below run.
                                xLedgerEntries = xNode.SelectNodes("ALLLEDGERENTRIES.LIST")

                                For Each xLedgerEntry As XmlNode In xLedgerEntries
                                    If counter = 0 Then
                                        Dim ledName As String = ""
                                        Dim amts As String = ""
                                        Try
                                            ledName = xLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                            amts = xLedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledName

                                        If amts.Contains("-") Then
                                            If amts.Contains("=") Then
                                                Dim arrsplit() As String
                                                arrsplit = amts.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts.Replace("-", "")
                                            End If
                                        Else
                                            If amts.Contains("=") Then
                                                Dim arrsplit() As String
                                                arrsplit = amts.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts


                                            End If

                                        End If
                                        Dim ledName_ As String = Nothing
                                        Try
                                            ' Only this list also records the first bank
                                            ' allocation's transaction type into column 10; a
                                            ' missing allocation leaves Nothing there.
                                            ledName_ = xLedgerEntry.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ledName_
                                    Else
                                        Try
                                            DGV_Display.Refresh()
                                            DGV_Display.ColumnCount = 11
                                        Catch ex As Exception

                                        End Try

                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = outtputdate
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VType
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNo
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = partyname
                                        Dim ledName1 As String = ""
                                        Dim amts1 As String = ""
                                        Try
                                            ledName1 = xLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                            amts1 = xLedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledName1

                                        If amts1.Contains("-") Then
                                            If amts1.Contains("=") Then
                                                Dim arrsplit() As String
                                                arrsplit = amts1.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts1.Replace("-", "")
                                            End If
                                        Else
                                            If amts1.Contains("=") Then
                                                Dim arrsplit() As String
                                                arrsplit = amts1.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts1


                                            End If

                                        End If
                                        Dim ledName_ As String = Nothing
                                        Try
                                            ledName_ = xLedgerEntry.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ledName_
                                    End If
                                    counter = counter + 1
                                Next
                            Catch ex As Exception

                            End Try


                            Try
                                ' Accounting allocations under inventory entries become rows like
                                ' the ledger entries, but no transaction type is written for them.
                                xLedgerEntries = xNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                                For Each xLedgerEntry As XmlNode In xLedgerEntries
                                    If counter = 0 Then
                                        Dim ledName As String = ""
                                        Dim amts As String = ""
                                        Try
                                            ledName = xLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                            amts = xLedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledName

                                        If amts.Contains("-") Then
                                            If amts.Contains("=") Then
                                                Dim arrsplit() As String
                                                arrsplit = amts.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts.Replace("-", "")
                                            End If
                                        Else
                                            If amts.Contains("=") Then
                                                Dim arrsplit() As String
                                                arrsplit = amts.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts


                                            End If

                                        End If
                                    Else
                                        Try
                                            DGV_Display.Refresh()
                                            DGV_Display.ColumnCount = 11
                                        Catch ex As Exception

                                        End Try

                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = outtputdate
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VType
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VNo
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = partyname
                                        Dim ledName1 As String = ""
                                        Dim amts1 As String = ""
                                        Try
                                            ledName1 = xLedgerEntry.SelectSingleNode("LEDGERNAME").InnerText
                                            amts1 = xLedgerEntry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ledName1

                                        If amts1.Contains("-") Then
                                            If amts1.Contains("=") Then
                                                Dim arrsplit() As String
                                                arrsplit = amts1.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arrsplit(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = amts1.Replace("-", "")
                                            End If
                                        Else
                                            If amts1.Contains("=") Then
                                                Dim arrsplit() As String
                                                arrsplit = amts1.Split("=")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arrsplit(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = amts1


                                            End If

                                        End If
                                    End If
                                    counter = counter + 1
                                Next
                            Catch ex As Exception

                            End Try
                        End If

                    Next
                Catch ex As Exception

                End Try
                ' A fresh table is filled on every ledger pass when either mapping option is
                ' ticked, and it is applied to every row in the grid so far.
                Dim objLedMappingTable As New DataTable
                If Chk_Trans_Parent.Checked Or Chk_Trans_PriGrp.Checked Then
                    Try
                        Dim MappingTallyconn As New Odbc.OdbcConnection
                        Try
                            ' The DSN is chosen by process bitness: a 4-byte pointer means a
                            ' 32-bit process and the 32-bit DSN, 8 bytes the 64-bit one; both use
                            ' port 9000.
                            If IntPtr.Size = 4 Then
                                MappingTallyconn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;" _
                                & "PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            ElseIf IntPtr.Size = 8 Then
                                MappingTallyconn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;" _
                                & "PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            End If
                        Catch ex As Exception
                        End Try

                        Dim Mappingstr As String = ""
                        ' Returns every ledger with its name, parent and primary group, read below
                        ' by index as columns 0, 1 and 2.
                        Mappingstr = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                        Try
                            MappingTallyconn.Open()
                            Dim tallyda As New Odbc.OdbcDataAdapter(Mappingstr, MappingTallyconn)
                            tallyda.Fill(objLedMappingTable)
                        Finally
                            MappingTallyconn.Close()
                        End Try
                        ' Each ledger row is compared with each grid row, without regard to case,
                        ' on the name in column 1. When several ledger rows match, the last one
                        ' written wins. The work grows with ledgers times grid rows, and the whole
                        ' loop repeats on every ledger pass.
                        For Each row As DataRow In objLedMappingTable.Rows
                            For R = 0 To DGV_Display.RowCount - 1
                                If LCase(row(0)) = LCase(DGV_Display.Rows(R).Cells(1).Value) Then

                                    DGV_Display.Rows(R).Cells(8).Value = row(1)
                                    DGV_Display.Rows(R).Cells(9).Value = row(2)

                                End If
                            Next

                        Next
                    Catch ex As Exception
                    End Try
                End If
                Try

                    ' Columns 4 and 5 are cut down to digits and points, so for example "-₹
                    ' 1,250.00" becomes "1250.00". This also turns the Decimal sums from payroll
                    ' merging back into text.
                    For N As Integer = 0 To DGV_Display.Rows.Count - 1
                        If DGV_Display.Rows(N).Cells(4).Value IsNot Nothing Then
                            ' ToString is needed because merged payroll cells hold Decimal values
                            ' rather than strings.
                            DGV_Display.Rows(N).Cells(4).Value = DGV_Display.Rows(N).Cells(4).Value.ToString.Replace("-", "")
                            Dim NumericValue As String = DGV_Display.Rows(N).Cells(4).Value

                            If NumericValue = Nothing Then
                            Else
                                ' For Each walks the original string, while each Replace removes
                                ' every copy of the unwanted character at once, so a repeated
                                ' comma or space is gone after its first visit.
                                For Each c As Char In NumericValue
                                    Select Case c
                                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."
                                        Case Else
                                            NumericValue = NumericValue.Replace(c, String.Empty)
                                    End Select
                                Next

                            End If

                            DGV_Display.Rows(N).Cells(4).Value = NumericValue
                        End If
                        ' Column 5 gets the same digit filter; a minus sign in it would be dropped
                        ' by the filter as well.
                        If DGV_Display.Rows(N).Cells(5).Value IsNot Nothing Then
                            Dim NumericValue As String = DGV_Display.Rows(N).Cells(5).Value
                            If NumericValue = Nothing Then

                            Else
                                For Each c As Char In NumericValue
                                    Select Case c
                                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "."
                                        Case Else
                                            NumericValue = NumericValue.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If

                            DGV_Display.Rows(N).Cells(5).Value = NumericValue
                        End If
                    Next
                Catch ex As Exception

                End Try
                ' Right alignment is reapplied on every ledger pass; it affects only the grid
                ' display and not the sheet.
                DGV_Display.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_Display.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                GFName = "CashBank_Transactions"
            Next
            ' The test comes after the ledger loop, so it means no ledger produced any row at all.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Worksheets.Add takes its position as the second argument, After, so the new sheet
            ' lands after the active sheet and becomes active; every later ActiveSheet call
            ' targets it.
            Dim Ws_1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetNameText As String = "CashBank_Transactions"
            Try
                ' If the name from ListOfSheetNames cannot be set, the current second is appended
                ' to SheetFileName and tried again; for example "Report" at second 37 becomes
                ' "Report37". SheetFileName is used later to come back to this sheet.
                SheetFileName = ListOfSheetNames(SheetNameText)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
                SheetFileName = SheetFileName & Now.Second
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 receives the grid's header texts in grid order, which the header-based column
            ' deletion further down depends on.
            For c As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_Display.Columns(c).HeaderText.ToString
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The rows travel through the clipboard: headers are left out because row 1 is
                ' already filled, the grid is copied as Unicode text, and the paste area starts at
                ' A2. For example, 40 rows and 11 columns select A2 to the ConvertToLetter column
                ' in row 41. The user's clipboard content is replaced and then cleared.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim clipText As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(clipText, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            End With
            With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                .bold = True
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Dim i As Object = Nothing
            ' Each column is fitted and then capped at a width of 80 with wrapping turned on, so
            ' long narrations wrap instead of stretching the sheet.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            ' Columns A, D, E and F are right-aligned; this comes after the earlier left alignment
            ' of column A, so column A ends right-aligned.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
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
                ' E and F hold grid columns 4 and 5, the amount columns, so the Comma style gives
                ' them thousands separators.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns are checked from 15 down to 1 so that deleting one shifts only the
                ' columns to its right, which have already been checked. Starting at 15 leaves
                ' room beyond the 11 pasted columns. In each step, a header matching an unticked
                ' option causes that column to be deleted.
                Dim lngSourceColumn As Integer = 15
                Dim cell1 As Object
                Do
                    If Chk_Trans_PriGrp.Checked = False Then
                        cell1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lngSourceColumn)
                        If cell1.Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(lngSourceColumn).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_Trans_Parent.Checked = False Then
                        cell1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lngSourceColumn)
                        If cell1.Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(lngSourceColumn).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                    If Chk_ShowNarrations.Checked = False Then
                        cell1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lngSourceColumn)
                        If cell1.Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(lngSourceColumn).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_PartyLedName.Checked = False Then
                        cell1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lngSourceColumn)
                        If cell1.Value = "PartyLedgerName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(lngSourceColumn).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_TransType.Checked = False Then
                        cell1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, lngSourceColumn)
                        If cell1.Value = "Trans_Type" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(lngSourceColumn).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    lngSourceColumn = lngSourceColumn - 1
                Loop Until lngSourceColumn < 1
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Removes the fallback XML file that the parsing step may have loaded, so a later
                ' run does not find a stale copy.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            If Chk_BBOBCB.Checked Then
                ' Taken while the report sheet is still active, this is the first free row under
                ' the transactions; the balance rows are pasted there later, after another sheet
                ' has become active.
                Dim XmlFilesCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Dim fromPeriod As String = Nothing
                Dim ToPeriod As String = Nothing

                fromPeriod = Trim(Txt_StartingPeriod.Text)
                ToPeriod = Trim(Txt_EndingPeriod.Text)
                Dim OBType As String = Nothing
                Dim CBType As String = Nothing
                ' Both select lists give seven columns: the period text as a date literal, ledger
                ' name, the OB or CB type, a blank number, the balance, and blank Debit and
                ' Credit. Apostrophes are doubled for the literal, so a'b becomes 'a''b'. The date
                ' cells are overwritten later with StartDate1 and EndDate1.
                OBType = "'" + Txt_StartingPeriod.Text.Replace("'", "''") + "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                CBType = "'" + Txt_EndingPeriod.Text.Replace("'", "''") + "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"
                Dim tallyconn As Object = Nothing
                Try
                    STartProgressBar()

                    Dim accQt As Excel.QueryTable
                    Dim objADOCmd As Object = Nothing
                    Dim cCount As Integer
                    Dim cbRow As Integer

                    ' The connection is a late-bound ADO object; if it cannot be opened, the
                    ' progress bar is ended, screen updating restored and the method left.
                    Try
                        If IntPtr.Size = 4 Then
                            tallyconn = CreateObject("ADODB.Connection")
                            tallyconn.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            tallyconn = CreateObject("ADODB.Connection")
                            tallyconn.Open("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    cCount = 1
                    Try
                        objADOCmd = CreateObject("ADODB.Recordset")
                        ' Cursor location 3 is ADO's client-side cursor; in Open, 1 and 3 are the
                        ' keyset cursor type and optimistic locking.
                        objADOCmd.CursorLocation = 3
                        Try
                            ' Balances are fetched for every ticked ledger. Rb_Greater keeps only a
                            ' positive opening balance; the closing balance query has no such filter.
                            If Rb_All.Checked Then
                                objADOCmd.Open("Select " + OBType + " from  Ledger Where " + BalanceLedgerFilter(""), tallyconn, 1, 3)
                            ElseIf Rb_Greater.Checked Then
                                objADOCmd.Open("Select " + OBType + " from  Ledger Where " + BalanceLedgerFilter(" And $OpeningBalance > 0"), tallyconn, 1, 3)
                            End If
                        Catch ex As Exception
                            ' Rethrowing sends any query error to the catch below, which shows the
                            ' "not Connected" message and leaves the method.
                            Throw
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
                    ' The helper sheet is added in front of the active report sheet and becomes
                    ' active, so the query tables below land on it.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    ' TblName keeps whatever name was actually set, because it is used afterwards
                    ' to delete the helper sheet.
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                        TblName = "TrailBalance"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance" & "_" & Now.Second
                        TblName = "TrailBalance" & "_" & Now.Second
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    ' The query table is placed at A1 of the helper sheet; Refresh writes a header
                    ' row followed by one row per opening balance.
                    accQt = CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objADOCmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Excel.QueryTable)
                    accQt.Refresh()
                    Try
                        objADOCmd = CreateObject("ADODB.Recordset")
                        objADOCmd.CursorLocation = 3
                        ' The closing balance query always uses the unfiltered ledger condition,
                        ' whichever radio button is ticked.
                        objADOCmd.Open("Select " + CBType + " from  Ledger Where " + BalanceLedgerFilter(""), tallyconn, 1, 3)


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
                    ' The closing table starts on the row after the opening block. For example, a
                    ' header and six opening rows fill seven rows, so cbRow is 8, and the second
                    ' table's own header lands on row 8.
                    cbRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    accQt = CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objADOCmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & cbRow & "")), Excel.QueryTable)
                    ' cDs is replaced here with an empty DataSet; the summary step reads
                    ' cDs.Tables(0) after FrmResultsEarlyBinding.
                    cDs = New DataSet

                    accQt.Refresh()
                    tallyconn.Close()
                    tallyconn = Nothing
                    Try

                        Dim StartDate As Date = StartDate1
                        Dim EndDate As Date = EndDate1
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        ' Selects the header row from A1 to its last filled cell and removes every
                        ' "$" in it, such as the one in the unaliased balance field's heading.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                         SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                         SearchFormat:=False, ReplaceFormat:=False)

                        Globals.ThisAddIn.Application.Rows(cbRow & ":" & cbRow).select
                        ' Deleting the second header row makes the closing rows follow the opening
                        ' rows directly, so every row from cbRow on is a closing balance.
                        Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Excel.XlDirection.xlUp)

                        ' Rows before cbRow take StartDate and the rest EndDate, replacing the
                        ' period text. A positive balance goes to Credit in column 7 with 0 Debit;
                        ' anything else goes to Debit as its absolute value. For example, -2500
                        ' gives Debit 2500 and Credit 0.
                        For cCount = 2 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                            If cCount >= cbRow Then
                                Globals.ThisAddIn.Application.Cells(cCount, 1).value() = EndDate
                            Else
                                Globals.ThisAddIn.Application.Cells(cCount, 1).value() = StartDate
                            End If
                            Try
                                If Globals.ThisAddIn.Application.Cells(cCount, 5).value() > 0 Then
                                    Globals.ThisAddIn.Application.Cells(cCount, 7).value() = Globals.ThisAddIn.Application.Cells(cCount, 5).value()
                                    Globals.ThisAddIn.Application.Cells(cCount, 6).value() = 0
                                Else
                                    Globals.ThisAddIn.Application.Cells(cCount, 7).value() = 0
                                    Globals.ThisAddIn.Application.Cells(cCount, 6).value() = Math.Abs(Globals.ThisAddIn.Application.Cells(cCount, 5).value())
                                End If

                            Catch ex As Exception

                            End Try
                        Next
                        ' With the balance column gone, the six columns line up with the report's
                        ' A to F: date, ledger name, type, number, then the two amount columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                            .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                            .VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        End With
                        With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                            .bold = True
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                        ' The address, for example "$A$1:$F$25", becomes "$A$2:$F$25" so the
                        ' header row stays out of the sort by ledger name.
                        Dim RangeDate As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address)
                        RangeDate = RangeDate.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(RangeDate).select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            .SortFields.Clear()
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.range(RangeDate).select()
                        ' The sorted balance rows are pasted under the transactions at the row
                        ' saved before the helper sheet was added, then the report's rows below
                        ' the header are sorted by ledger name.
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & XmlFilesCount & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        RangeDate = CStr(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address)
                        RangeDate = RangeDate.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(RangeDate).select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            .SortFields.Clear()
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With
                        Dim Entiredata As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.usedRange.address)
                        Entiredata = Entiredata.Replace("$", "")
                        Dim RangeArray() As String
                        RangeArray = Entiredata.Split(":")
                        Try
                            ' This last sort covers the whole sheet, treats row 1 as a header, and
                            ' orders rows by column A and then column D.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"),
                                     SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"),
                                     SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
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
                        Try
                            Globals.ThisAddIn.Application.Range("A2").Select()
                            ' Copies the format of A2 to all of column A so the pasted balance
                            ' dates display like the first transaction date.
                            Globals.ThisAddIn.Application.Selection.Copy
                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False,
                            Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Globals.ThisAddIn.Application.Range("A2").Select()
                        Catch ex As Exception

                        End Try
                        ' Alerts were turned off just before this block, so deleting the helper
                        ' sheet does not ask for confirmation.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select
                        Globals.ThisAddIn.Application.Cells(1, 1).select

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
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
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                        EndProgressBar()
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                Finally
                    ' A state of 0 is ADO's closed state; the connection is set to Nothing after
                    ' its normal close, so this only closes it on paths that failed before that
                    ' point.
                    If tallyconn IsNot Nothing AndAlso tallyconn.State <> 0 Then tallyconn.Close()
                End Try
            End If
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                If s = Nothing Then
                    EndProgressBar()
                    MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Delete_DupHeader()
        Try
            ' The parent and primary group step for the balance rows runs only when both mapping
            ' options and the balance option are all ticked.
            If Chk_Trans_Parent.Checked = True And Chk_Trans_PriGrp.Checked And Chk_BBOBCB.Checked = True Then
                Add_ParentPriGrp_OBCB()
            End If
        Catch ex As Exception

        End Try

        ' The form is closed and disposed before the summary step, which after this point reads
        ' only check box state, shared fields and the workbook.
        Me.Close()
        MyBase.Dispose()
        If Chk_Details_Summary.Checked = True Then
            Try
                Dim FolderNameText As String = DB_SaveLocation & "\"
                Dim filenames As String = DB_FileName & ".xlsx"

                ' Saves under DB_SaveLocation as DB_FileName with an .xlsx extension in the Open
                ' XML format; a failed SaveAs is ignored, and the Save below runs either way.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(FolderNameText & filenames, Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            GFName = "DB_Summary"
            ' The workbook's full path is stored in GlobalVariable1.s before LoadGlobalVariables
            ' is called.
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            LoadGlobalVariables()
            Dim FrmNav As FrmNavigate = New FrmNavigate

            STartProgressBar()
            With FrmNav
                ' When FrmResultsEarlyBinding returns True but the first table of cDs has no rows,
                ' the method shows a message and returns before the final save.
                If FrmResultsEarlyBinding() = True Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' List_To_Delete is set before LoadClassify and ExportToExcel are called in
                    ' that order on the new FrmNavigate instance.
                    List_To_Delete = "CashBank_Summary"
                    .LoadClassify()
                    .ExportToExcel()
                End If
                EndProgressBar()
                .DataGridView1.DoubleBuffered(True)
            End With
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ' One "$Name = '...'" term per ticked ledger, each followed by extra, joined with Or.
    Private Function BalanceLedgerFilter(extra As String) As String
        Dim parts As New List(Of String)
        For Each item In Chk_Grpledger.CheckedItems
            ' Apostrophes in the ledger name are doubled for the quoted literal. For example,
            ' "Cash" with extra " And $OpeningBalance > 0" gives "$Name = 'Cash' And
            ' $OpeningBalance > 0".
            parts.Add("$Name = '" & item.ToString.Replace("'", "''") & "'" & extra)
        Next
        ' And binds more tightly than Or, so each ledger's own filter stays attached to its term
        ' when joined, as in "$Name = 'A' And … Or $Name = 'B' And …". With no ticked items the
        ' result is empty, and the query ends in a bare Where.
        Return String.Join(" Or ", parts)
    End Function
End Class
