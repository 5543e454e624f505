' Fetches voucher data as XML text, flattens each voucher's cost-centre allocations into rows of
' the Dgv_Display grid, and copies that grid onto a new worksheet in the active workbook.
' CostCentre_Transaction runs every step in a fixed order. It checks the dates, requests and
' cleans the text, and parses the XML with a file fallback. It then builds rows by voucher type,
' splits amounts by sign into columns 6 and 7, and drops rows without a ledger name and the
' unchosen optional columns. Finally it pastes and formats the sheet. Excel screen updating and
' alerts are off throughout and are switched back on before each message exit and at normal
' completion.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports Microsoft.Office.Core
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export from form state: it reads the two date pickers and the party and
    ''' narration check boxes, fills Dgv_Display, and writes it to a new sheet. Rows are appended to
    ''' the grid, so any rows already in it are pasted too. Most steps sit in their own Try with an
    ''' empty Catch, so a failure there skips only that step and the export goes on with whatever
    ''' was built so far.
    ''' </summary>
    Sub CostCentre_Transaction()
        ' Turned off first so the many sheet selections and format changes below do not redraw the
        ' window one by one, and so Excel shows no prompts while sheets are added and renamed. The
        ' message paths and the normal end set both flags back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            '_______________________Validate the From and To Date_________________________________________
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date = True Then
                ' The test is strict and uses .Date, so equal start and end days pass and the time
                ' of day is ignored. Only the order of the two dates is checked here. On failure
                ' the method leaves before any progress bar is started and before anything is
                ' fetched.
                MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ' The progress bar started here is ended at 75 once the text has been fetched, and
            ' another one is started at 100 for the parse and sheet work.
            StartProgressBar1()
            Dim XMLData As String
            XMLData = Nothing
            ' RequestXML is cleared and then set from gReSecFld before Response_TallyRequest runs,
            ' so the request never starts with a value left over from an earlier run unless
            ' gReSecFld itself holds one.
            RequestXML = Nothing
            Try

                Try
                    ' Any exception from reading gReSecFld is swallowed, which leaves RequestXML
                    ' as Nothing for the request that follows.
                    RequestXML = gReSecFld
                Catch ex As Exception
                End Try

                XMLData = Nothing
                ' Response_TallyRequest is not wrapped on its own, so an exception from it lands
                ' in the Catch at 63. That Catch ends the progress bar, restores the Excel flags
                ' and exits without any message.
                XMLData = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the whole response, including any inside
                    ' names or narrations. If the response is Nothing, Replace throws, the empty
                    ' Catch swallows it, and the Nothing check just below handles the case.
                    XMLData = XMLData.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' Called between the clean-up and the Nothing check. Any exception it raises
                    ' is ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try

                Try

                    ' A response of Nothing is taken to mean the source application is not open.
                    ' The user is told so, the form closes and the method exits, so no sheet is
                    ' created.
                    If XMLData = Nothing Then
                        EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Me.Close()
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Reached when the request or the steps around it throw. The method leaves
                ' quietly, with no sheet and no message, after switching the Excel flags back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End Try

            Try
                ' HttpReplace runs a second time here, after the fetch block, again with any
                ' exception ignored.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Ends the progress bar started at 24 before the text clean-up.
            EndProgressBar()
            ' Repeats the guard for a response that reached this point as Nothing. The method
            ' exits without a message.
            If XMLData = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim inputString As String = XMLData
                ' Encoded carriage returns, line feeds and &quot; references are removed before
                ' parsing, so names and narrations load as single lines. A double quote written as
                ' &quot; therefore disappears from every value. The CR LF pair is listed first so
                ' it is removed as one match.
                Dim rgx1 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' rgx1 removes every match in one pass over the whole text. For example, a
                ' narration holding "line one&#13;&#10;line two" becomes "line oneline two".
                Dim outputString As String = rgx1.Replace(inputString, "")
                XMLData = outputString
            Catch ex As Exception

            End Try

            Try
                ' Character code 5 is a control character that XML 1.0 does not allow in a
                ' document, so XmlDocument.Load would reject the text. Each occurrence becomes a
                ' space, which keeps the words on either side apart. A Nothing value throws here
                ' and is ignored.
                XMLData = XMLData.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            ' Starts the second progress bar, which covers parsing, row building and the sheet
            ' work. Each exit path from here on calls EndProgressBar.
            StartProgressBar()

            Try
                'Create an instance of XmlDocument object
                Dim xmldoc As New XmlDocument()
                'Finds all the node by name that matches
                Try
                    ' The cleaned text is parsed straight from memory. If it is still not
                    ' well-formed XML, Load throws and the fallback below is used.
                    xmldoc.Load(New StringReader(XMLData))
                Catch ex As Exception
                    ' GetNewXMLFile receives the same text, and the document is then loaded from
                    ' the test_Db.XML path under pfFolderPath. If this second load also fails, the
                    ' exception goes to the Catch at 1810, which shows its message and exits. The
                    ' file is deleted near the end of a successful run.
                    GetNewXMLFile(XMLData)
                    xmldoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' The absolute path selects only VOUCHER elements that sit directly under
                ' ENVELOPE/BODY/DATA/COLLECTION. Vouchers anywhere else are ignored. An empty
                ' result leaves the grid empty, which later gives the "No Records" message.
                Dim selectSingleNode As XmlNodeList = xmldoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' One pass per voucher. The header fields read at the top are copied onto every
                ' row the voucher produces, so all of a voucher's rows share its date, type,
                ' number and party.
                For Each xNodes As XmlNode In selectSingleNode                                                          'VOUCHER
                    'Finds all the node by name that matches
                    Dim sVoucherDate As String = ""
                    Dim sVoucherType As String = ""
                    Dim sVoucherNumber As String = ""
                    Dim sParty As String = ""
                    Dim sNarration As String = Nothing
                    Dim dDate1 As String = Nothing
                    ' The default "NO" means a voucher without an ISOPTIONAL element keeps its
                    ' plain number.
                    Dim isOptional As String = "NO"
                    Try
                        ' The four reads share one Try and run in order. A missing element stops
                        ' the chain at that read, and the later fields keep their defaults. A
                        ' voucher with no DATE therefore also ends up with an empty type and
                        ' number. Such a voucher matches none of the named types and falls into
                        ' the final Else branch, where an empty type is not on the skip list.
                        sVoucherDate = xNodes.SelectSingleNode("DATE").InnerText 'voucher Date 
                        sVoucherType = xNodes.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        sVoucherNumber = xNodes.SelectSingleNode("VOUCHERNUMBER").InnerText
                        isOptional = xNodes.SelectSingleNode("ISOPTIONAL").InnerText
                        ' The comparison ignores case, so "Yes", "YES" and "yes" all count. For a
                        ' voucher number 12 marked optional, the grid shows "(Optional)12" in
                        ' every row of that voucher.
                        If LCase(isOptional) = LCase("Yes") Then sVoucherNumber = "(Optional)" & sVoucherNumber

                    Catch ex As Exception

                    End Try

                    Try
                        ' The party is read in its own Try, so a voucher without PARTYNAME still
                        ' keeps the type and number read above.
                        sParty = xNodes.SelectSingleNode("PARTYNAME").InnerText '
                    Catch ex As Exception

                    End Try

                    Try
                        ' sNarration starts as Nothing rather than "". When NARRATION is missing,
                        ' the narration cell is set to Nothing, the same as a cell that was never
                        ' written.
                        sNarration = xNodes.SelectSingleNode("NARRATION").InnerText '
                    Catch ex As Exception

                    End Try
                    Try
                        ' A DATE that is empty or shorter than eight characters skips this
                        ' block and leaves the date empty.
                        If Not sVoucherDate Is Nothing AndAlso sVoucherDate.Length >= 8 Then


                            ' DATE is expected as eight digits, YYYYMMDD. Characters 6-7 are the
                            ' day, 4-5 the month and 0-3 the year, so CDate is given "DD/MM/YYYY".
                            ' Its result only tests the parse: the next line always overwrites
                            ' dDate1.
                            dDate1 = CDate(sVoucherDate.Substring(6, 2) & "/" & sVoucherDate.Substring(4, 2) & "/" & sVoucherDate.Substring(0, 4))
                            ' The displayed date is "DD <month name> YYYY". The month name comes
                            ' from getMonthName applied to the two month digits. The text is kept
                            ' as a String, so the grid and the sheet receive text rather than a
                            ' date value.
                            dDate1 = sVoucherDate.Substring(6, 2) & " " & getMonthName(sVoucherDate.Substring(4, 2)) & " " & sVoucherDate.Substring(0, 4)

                        End If
                    Catch ex As Exception
                        ' CDate reads the string by the current culture, so "DD/MM/YYYY" can fail
                        ' to parse. The Catch then builds the same display text, so the result
                        ' does not depend on the culture. This line is only reached when DATE has
                        ' at least eight characters, because the If guards the whole block.
                        dDate1 = sVoucherDate.Substring(6, 2) & " " & getMonthName(sVoucherDate.Substring(4, 2)) & " " & sVoucherDate.Substring(0, 4)
                    End Try

                    ' Journal, receipt, payment and contra vouchers are matched without regard to
                    ' case. They are expanded from ALLLEDGERENTRIES.LIST only; their LEDGERENTRIES
                    ' and inventory entries are not read in this branch.
                    If LCase(sVoucherType) = LCase("journal") Or LCase(sVoucherType) = LCase("receipt") Or LCase(sVoucherType) = LCase("payment") Or LCase(sVoucherType) = LCase("contra") Then
                        ' This header row holds the voucher fields and is later filled by the
                        ' first cost centre of the first ledger entry. If that entry has no
                        ' cost-centre allocation, the row's ledger cell stays empty, and the
                        ' clean-up after parsing removes the row.
                        Dgv_Display.Rows.Add()
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                        ' Narration is written to this header row only. Rows added for further
                        ' cost centres or ledger entries leave column 8 empty, so a voucher's
                        ' narration appears at most once.
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = sNarration 'Narration

                        Dim allleadgerEntries As XmlNodeList
                        ' Every ALLLEDGERENTRIES.LIST child of the voucher, in document order. The
                        ' first one is handled differently from the rest through lx.
                        allleadgerEntries = xNodes.SelectNodes("ALLLEDGERENTRIES.LIST")     '--Each journal 
                        ' lx counts the ledger entries seen in this voucher. Only the entry with
                        ' lx = 0 writes into the header row; each later entry starts a new row of
                        ' its own.
                        Dim lx As Integer = 0
                        For Each xTransEntry As XmlNode In allleadgerEntries


                            ' The first ledger entry adds no row; its first cost centre fills the
                            ' header row added at 160.
                            If lx = 0 Then
                                Dim sLedgerName As String = ""
                                Dim sAmount As String = ""

                                Try
                                    ' The ledger name is read once per entry and copied to each
                                    ' cost-centre row of that entry. If LEDGERNAME is missing, the
                                    ' name stays empty. Every row of that entry then has an empty
                                    ' ledger cell and is later removed.
                                    sLedgerName = xTransEntry.SelectSingleNode("LEDGERNAME").InnerText  'Ledger
                                    sAmount = xTransEntry.SelectSingleNode("AMOUNT").InnerText          'Amount
                                Catch ex As Exception

                                End Try
                                Dim allallocation As XmlNodeList
                                ' A ledger entry can hold several cost categories, and each of
                                ' them holds its own cost-centre list. Both levels are walked
                                ' below.
                                allallocation = xTransEntry.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                ' Declared per ledger entry and not reset per category. The second
                                ' category's first cost centre therefore still adds a new row
                                ' instead of overwriting the row filled by the first category.
                                Dim costCentreRows As Integer = 0
                                For Each xTransAll As XmlNode In allallocation
                                    Dim sCostCategory As String = ""

                                    Try
                                        ' A missing CATEGORY leaves an empty category. The cost
                                        ' centres under it are still listed with that empty
                                        ' category.
                                        sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                    Catch ex As Exception

                                    End Try

                                    Dim allCostCentre As XmlNodeList
                                    ' Only cost centres directly under this category element are
                                    ' read. A category without any adds no row and leaves the
                                    ' counter unchanged.
                                    allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                    For Each xTransCostCen As XmlNode In allCostCentre

                                        Dim sCostCentre As String = ""
                                        Dim sAllAmount As String = ""
                                        ' costCentreRows counts the rows of this ledger entry. The
                                        ' first cost centre writes into the current last row, and
                                        ' each further one adds a row.
                                        If costCentreRows = 0 Then
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                            Catch ex As Exception

                                            End Try

                                            ' Fills the row that is last at this moment, which is
                                            ' the voucher's header row. Worked case: an entry with
                                            ' category A holding centres C1 and C2, then category
                                            ' B holding C3, gives the header row for C1 and two
                                            ' added rows for C2 and C3.
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                        Else

                                            ' Each further cost centre gets a new row with the
                                            ' voucher fields copied in. Narration is not copied.
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                            Try

                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            ' The amount written to column 6 is the cost-centre
                                            ' AMOUNT, not the ledger entry's amount. It is later
                                            ' split by sign into columns 6 and 7.
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount
                                        End If
                                        ' Counted after the row is written, so the first cost
                                        ' centre of each entry always takes the If branch.
                                        costCentreRows = costCentreRows + 1
                                    Next

                                Next

                            Else
                                ' Later ledger entries add their row before any allocation is
                                ' read. If the entry has no cost centres, the row keeps only the
                                ' voucher fields, its ledger cell stays Nothing, and the clean-up
                                ' removes it. Worked case: entries E1(C1), E2(no centres), E3(C2)
                                ' leave three rows, and the E2 row is removed.
                                Dgv_Display.Rows.Add()
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                Dim sLedgerName As String = ""
                                Dim sAmount As String = ""

                                Try
                                    sLedgerName = xTransEntry.SelectSingleNode("LEDGERNAME").InnerText  'Ledger
                                    sAmount = xTransEntry.SelectSingleNode("AMOUNT").InnerText          'Amount
                                Catch ex As Exception

                                End Try
                                Dim allallocation As XmlNodeList
                                allallocation = xTransEntry.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                ' Reset for this entry, so its first cost centre lands on the row
                                ' added at 247 rather than on a row of an earlier entry.
                                Dim costCentreRows As Integer = 0
                                For Each xTransAll As XmlNode In allallocation
                                    Dim sCostCategory As String = ""

                                    Try
                                        sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                    Catch ex As Exception

                                    End Try

                                    Dim allCostCentre As XmlNodeList
                                    allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                    For Each xTransCostCen As XmlNode In allCostCentre

                                        Dim sCostCentre As String = ""
                                        Dim sAllAmount As String = ""
                                        ' The row added at 247 is still the last row here, so this
                                        ' first cost centre fills it.
                                        If costCentreRows = 0 Then
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                            Catch ex As Exception

                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        Else

                                            ' A second or later cost centre of the same entry gets
                                            ' its own row.
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty


                                            Try

                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try


                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        End If
                                        costCentreRows = costCentreRows + 1
                                    Next

                                Next
                            End If
                            ' Incremented for each entry, whether or not it had cost centres. Only
                            ' the first entry in the list can reuse the header row.
                            lx = lx + 1
                        Next


                    ElseIf LCase(sVoucherType) = LCase("sales") Then
                        Dgv_Display.Rows.Add()
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = sNarration 'Narration


                        Dim ledgerEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                        ' Only direct LEDGERENTRIES.LIST children of the voucher are read here.
                        ' ALLLEDGERENTRIES.LIST entries are handled in the next pass.
                        ledgerEntries = xNodes.SelectNodes("LEDGERENTRIES.LIST")      '-----------------

                        ' rowsCount is shared by all three passes of this branch and never reset.
                        ' Only the very first entry across all three lists can fill the header
                        ' row; every other entry adds a row. Worked case: one LEDGERENTRIES entry,
                        ' then two ALLLEDGERENTRIES entries, gives rowsCount values 0, 1 and 2, so
                        ' only the first uses the header row.
                        Dim rowsCount As Integer = 0
                        For Each x0tx As XmlNode In ledgerEntries
                            'Finds all the node by name that matches

                            If rowsCount = 0 Then             'Transaction is FROM
                                Dim sLedgerName As String = ""
                                Dim sAmount As String = ""

                                Try
                                    ' Name and amount share a Try. If LEDGERNAME is missing,
                                    ' AMOUNT is skipped and the name stays empty, so this entry's
                                    ' rows are dropped later.
                                    sLedgerName = x0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                    sAmount = x0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                Catch ex As Exception
                                End Try
                                Dim allallocation As XmlNodeList
                                allallocation = x0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                ' Counts cost-centre rows within this ledger entry across all of
                                ' its categories, as in the journal branch.
                                Dim costCentreRows As Integer = 0
                                For Each xTransAll As XmlNode In allallocation
                                    Dim sCostCategory As String = ""

                                    Try
                                        sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                    Catch ex As Exception
                                    End Try

                                    Dim allCostCentre As XmlNodeList
                                    allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                    For Each xTransCostCen As XmlNode In allCostCentre

                                        Dim sCostCentre As String = ""
                                        Dim sAllAmount As String = ""
                                        If costCentreRows = 0 Then
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                            Catch ex As Exception
                                            End Try

                                            ' Reached only for the first LEDGERENTRIES entry's
                                            ' first cost centre, which takes the header row from
                                            ' 332.
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        Else
                                            ' Later cost centres of the same entry add rows that
                                            ' copy the voucher fields without narration.
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try


                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        End If
                                        costCentreRows = costCentreRows + 1
                                    Next

                                Next


                            Else

                                ' Every LEDGERENTRIES entry after the first starts a row at once.
                                ' The row is kept only if a cost centre below fills its ledger
                                ' cell.
                                Dgv_Display.Rows.Add()
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                Dim sLedgerName As String = ""
                                Dim sAmount As String = ""

                                Try
                                    ' The name read here goes to every cost-centre row this entry
                                    ' produces, including rows added for later categories.
                                    sLedgerName = x0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                    sAmount = x0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                Catch ex As Exception

                                End Try
                                Dim allallocation As XmlNodeList
                                allallocation = x0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                Dim costCentreRows As Integer = 0
                                For Each xTransAll As XmlNode In allallocation
                                    Dim sCostCategory As String = ""

                                    Try
                                        sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                    Catch ex As Exception

                                    End Try

                                    Dim allCostCentre As XmlNodeList
                                    allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                    For Each xTransCostCen As XmlNode In allCostCentre

                                        Dim sCostCentre As String = ""
                                        Dim sAllAmount As String = ""
                                        If costCentreRows = 0 Then
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                            Catch ex As Exception

                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        Else
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName     'sPartyLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                        End If
                                        costCentreRows = costCentreRows + 1
                                    Next

                                Next


                            End If
                            ' Counted per entry even when the entry has no cost centres, so an
                            ' entry without allocations still stops later entries from using the
                            ' header row.
                            rowsCount = rowsCount + 1
                        Next


                        '____________________________________________________________________________________

                        '_________________________________(ALLLEDGERENTRIES)vs sales(ledgerEntries)__________________
                        Try
                            ' Wrapped in its own Try, so an error in this pass ends only this
                            ' pass. Rows already written stay, and the inventory pass still runs.
                            ' rowsCount carries on from the LEDGERENTRIES pass.
                            Dim allledgerEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                            allledgerEntries = xNodes.SelectNodes("ALLLEDGERENTRIES.LIST")      '-----------------

                            ' Each ALLLEDGERENTRIES.LIST child is handled with the same row rules
                            ' as the LEDGERENTRIES pass.
                            For Each allx0tx As XmlNode In allledgerEntries
                                'Finds all the node by name that matches

                                If rowsCount = 0 Then             'Transaction is FROM
                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = allx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                        sAmount = allx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                    Catch ex As Exception
                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = allx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception
                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception
                                                End Try

                                                ' Only reached when the LEDGERENTRIES pass found no
                                                ' entries at all, so the header row is still
                                                ' unclaimed.
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                Else

                                    ' With any earlier entry seen, each ALLLEDGERENTRIES entry
                                    ' adds its own row first.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = allx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                        sAmount = allx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                    Catch ex As Exception

                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = allx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception

                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName     'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                End If
                                ' Keeps counting from the earlier pass, so the inventory pass sees
                                ' the total number of ledger entries read so far.
                                rowsCount = rowsCount + 1
                            Next
                        Catch ex As Exception

                        End Try


                        '____________________________________________________________________________________
                        '============================(InventoryEntries)inventoryEntries_Sales ========================
                        Try
                            Dim inventoryEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                            ' Selects the accounting allocations nested one level inside each
                            ' inventory entry. Each allocation is handled like a ledger entry: its
                            ' LEDGERNAME, categories and cost centres.
                            inventoryEntries = xNodes.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")      '-----------------

                            ' If no ledger entry was seen in either earlier pass, the first
                            ' allocation fills the header row; otherwise each allocation adds a
                            ' row.
                            For Each inventx0tx As XmlNode In inventoryEntries
                                'Finds all the node by name that matches

                                If rowsCount = 0 Then             'Transaction is FROM
                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = inventx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                        sAmount = inventx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                    Catch ex As Exception
                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = inventx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception
                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception
                                                End Try

                                                ' Only reached when the voucher had no LEDGERENTRIES
                                                ' or ALLLEDGERENTRIES entries.
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                Else

                                    ' Each allocation after the first entry adds a row before its
                                    ' cost centres are read.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = inventx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                        sAmount = inventx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                    Catch ex As Exception

                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = inventx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception

                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName     'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                End If
                                ' Counted even for allocations without cost centres.
                                rowsCount = rowsCount + 1
                            Next
                        Catch ex As Exception

                        End Try

                        '____________________________________________________________________________________
                    ElseIf LCase(sVoucherType) = LCase("purchase") Or LCase(sVoucherType) = "excise - purchase" Or LCase(sVoucherType) = "timber purchase" Or LCase(sVoucherType) = "timber sales" Then

                        ' The purchase branch matches "purchase" and three fixed type names, all
                        ' without regard to case. "timber sales" is listed here, so vouchers of
                        ' that type are handled by this branch and not by the sales branch above.
                        ' The steps mirror the sales branch.
                        Dgv_Display.Rows.Add()
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = sNarration 'Narration


                        Dim ledgerEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                        ' First of the three passes for this branch: direct LEDGERENTRIES.LIST
                        ' children of the voucher.
                        ledgerEntries = xNodes.SelectNodes("LEDGERENTRIES.LIST")      '-----------------

                        ' Shared and never reset across all three passes, as in the sales branch.
                        ' Only the first entry found anywhere fills the header row.
                        Dim rowsCount As Integer = 0
                        For Each x0tx As XmlNode In ledgerEntries
                            'Finds all the node by name that matches

                            If rowsCount = 0 Then             'Transaction is FROM
                                Dim sLedgerName As String = ""
                                Dim sAmount As String = ""

                                Try
                                    sLedgerName = x0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                    sAmount = x0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                Catch ex As Exception
                                End Try
                                Dim allallocation As XmlNodeList
                                allallocation = x0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                Dim costCentreRows As Integer = 0
                                For Each xTransAll As XmlNode In allallocation
                                    Dim sCostCategory As String = ""

                                    Try
                                        sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                    Catch ex As Exception
                                    End Try

                                    Dim allCostCentre As XmlNodeList
                                    allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                    For Each xTransCostCen As XmlNode In allCostCentre

                                        Dim sCostCentre As String = ""
                                        Dim sAllAmount As String = ""
                                        If costCentreRows = 0 Then
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                            Catch ex As Exception
                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        Else
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try


                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        End If
                                        costCentreRows = costCentreRows + 1
                                    Next

                                Next


                            Else

                                Dgv_Display.Rows.Add()
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                Dim sLedgerName As String = ""
                                Dim sAmount As String = ""

                                Try
                                    sLedgerName = x0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                    sAmount = x0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                Catch ex As Exception

                                End Try
                                Dim allallocation As XmlNodeList
                                allallocation = x0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                Dim costCentreRows As Integer = 0
                                For Each xTransAll As XmlNode In allallocation
                                    Dim sCostCategory As String = ""

                                    Try
                                        sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                    Catch ex As Exception

                                    End Try

                                    Dim allCostCentre As XmlNodeList
                                    allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                    For Each xTransCostCen As XmlNode In allCostCentre

                                        Dim sCostCentre As String = ""
                                        Dim sAllAmount As String = ""
                                        If costCentreRows = 0 Then
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                            Catch ex As Exception

                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        Else
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName     'sPartyLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                        End If
                                        costCentreRows = costCentreRows + 1
                                    Next

                                Next


                            End If
                            ' Counted per entry, so the ALLLEDGERENTRIES pass starts from the
                            ' number of LEDGERENTRIES entries.
                            rowsCount = rowsCount + 1
                        Next


                        '____________________________________________________________________________________

                        '_________________________________(ALLLEDGERENTRIES)vs sales(ledgerEntries)__________________
                        Try
                            ' Wrapped like its sales counterpart: a failure here ends only this
                            ' pass and keeps the rows already written.
                            Dim allledgerEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                            allledgerEntries = xNodes.SelectNodes("ALLLEDGERENTRIES.LIST")      '-----------------

                            For Each allx0tx As XmlNode In allledgerEntries
                                'Finds all the node by name that matches

                                If rowsCount = 0 Then             'Transaction is FROM
                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = allx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                        sAmount = allx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                    Catch ex As Exception
                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = allx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception
                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception
                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                ' An added row for a second or later cost centre of
                                                ' the same ALLLEDGERENTRIES entry.
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                Else

                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = allx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                        sAmount = allx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                    Catch ex As Exception

                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = allx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception

                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName     'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                End If
                                ' Carries the running count into the inventory pass.
                                rowsCount = rowsCount + 1
                            Next
                        Catch ex As Exception

                        End Try


                        '____________________________________________________________________________________
                        '============================(InventoryEntries)inventoryEntries_purchase ========================

                        Dim inventoryEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                        ' Unlike the sales branch, this inventory pass has no Try of its own. An
                        ' error here goes to the Catch at 1810, which stops processing all
                        ' remaining vouchers.
                        inventoryEntries = xNodes.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")      '-----------------

                        ' The first allocation fills the header row only when both earlier passes
                        ' found nothing; each other allocation adds a row.
                        For Each inventx0tx As XmlNode In inventoryEntries
                            'Finds all the node by name that matches

                            If rowsCount = 0 Then             'Transaction is FROM
                                Dim sLedgerName As String = ""
                                Dim sAmount As String = ""

                                Try
                                    sLedgerName = inventx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                    sAmount = inventx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                Catch ex As Exception
                                End Try
                                Dim allallocation As XmlNodeList
                                allallocation = inventx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                Dim costCentreRows As Integer = 0
                                For Each xTransAll As XmlNode In allallocation
                                    Dim sCostCategory As String = ""

                                    Try
                                        sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                    Catch ex As Exception
                                    End Try

                                    Dim allCostCentre As XmlNodeList
                                    allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                    For Each xTransCostCen As XmlNode In allCostCentre

                                        Dim sCostCentre As String = ""
                                        Dim sAllAmount As String = ""
                                        If costCentreRows = 0 Then
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                            Catch ex As Exception
                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        Else
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                        End If
                                        costCentreRows = costCentreRows + 1
                                    Next

                                Next

                            Else

                                ' Row for an inventory allocation after earlier entries. The row
                                ' is dropped later if the allocation has no cost centre.
                                Dgv_Display.Rows.Add()
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                Dim sLedgerName As String = ""
                                Dim sAmount As String = ""

                                Try
                                    sLedgerName = inventx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                    sAmount = inventx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                Catch ex As Exception

                                End Try
                                Dim allallocation As XmlNodeList
                                allallocation = inventx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                Dim costCentreRows As Integer = 0
                                For Each xTransAll As XmlNode In allallocation
                                    Dim sCostCategory As String = ""

                                    Try
                                        sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                    Catch ex As Exception

                                    End Try

                                    Dim allCostCentre As XmlNodeList
                                    allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                    For Each xTransCostCen As XmlNode In allCostCentre

                                        Dim sCostCentre As String = ""
                                        Dim sAllAmount As String = ""
                                        If costCentreRows = 0 Then
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                            Catch ex As Exception

                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                        Else
                                            Dgv_Display.Rows.Add()
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                            Try
                                                sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName     'sPartyLedgerName
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                        End If
                                        costCentreRows = costCentreRows + 1
                                    Next

                                Next

                            End If
                            ' Counted per allocation, whether or not it had cost centres.
                            rowsCount = rowsCount + 1
                        Next
                    Else

                        ' The voucher types in this list produce no rows at all; they are matched
                        ' without regard to case. Any other type not named in the earlier
                        ' branches, including an empty type, goes to the Else below.
                        If LCase(sVoucherType) = "attendance" Or LCase(sVoucherType) = LCase("Mfg Journal") Or LCase(sVoucherType) = "memorandum" Or LCase(sVoucherType) = LCase("Delivery note") Or LCase(sVoucherType) = LCase("Receipt Note") Or LCase(sVoucherType) = LCase("Stock Journal") Or LCase(sVoucherType) = LCase("Rejections in") Or LCase(sVoucherType) = LCase("Rejections out") Or LCase(sVoucherType) = LCase("Cancelled") Or LCase(sVoucherType) = LCase("Physical Stock") Then
                        Else
                            ' Other voucher types get a header row with narration, then three
                            ' passes: ALLLEDGERENTRIES.LIST first, then LEDGERENTRIES.LIST, then
                            ' inventory accounting allocations.
                            Dgv_Display.Rows.Add()
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = sNarration 'Narration


                            Dim allledgerEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                            ' This branch reads ALLLEDGERENTRIES.LIST before LEDGERENTRIES.LIST,
                            ' the reverse of the sales and purchase order.
                            allledgerEntries = xNodes.SelectNodes("ALLLEDGERENTRIES.LIST")      '-----------------

                            ' Counts entries of the ALLLEDGERENTRIES pass only. It is used again
                            ' by the inventory pass test.
                            Dim allledgerRowsCount As Integer = 0
                            For Each allx0tx As XmlNode In allledgerEntries
                                'Finds all the node by name that matches

                                If allledgerRowsCount = 0 Then             'Transaction is FROM
                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = allx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                        sAmount = allx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                    Catch ex As Exception
                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = allx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception
                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception
                                                End Try

                                                ' The first ALLLEDGERENTRIES entry's first cost
                                                ' centre fills the header row from 1325.
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                Else

                                    ' Each further ALLLEDGERENTRIES entry adds its own row before
                                    ' reading allocations.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = allx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                        sAmount = allx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                    Catch ex As Exception

                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = allx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception

                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName     'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                End If
                                ' Counted for every entry, so a non-zero value means this pass
                                ' used the header row or added rows after it.
                                allledgerRowsCount = allledgerRowsCount + 1
                            Next

                            Dim ledgerEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                            ' Second pass of this branch, over direct LEDGERENTRIES.LIST children.
                            ledgerEntries = xNodes.SelectNodes("LEDGERENTRIES.LIST")      '-----------------

                            ' Starts at zero on its own, apart from allledgerRowsCount. The first
                            ' LEDGERENTRIES entry therefore writes its first cost centre into
                            ' whichever row is last at this point, which is the header row or the
                            ' last row written by the ALLLEDGERENTRIES pass.
                            Dim rowsCount As Integer = 0
                            For Each x0tx As XmlNode In ledgerEntries
                                'Finds all the node by name that matches

                                If rowsCount = 0 Then             'Transaction is FROM
                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = x0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                        sAmount = x0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                    Catch ex As Exception
                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = x0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception
                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception
                                                End Try

                                                ' Writes into the current last row, following the
                                                ' rowsCount rule above.
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory 'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre 'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount
                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next


                                Else

                                    ' Each LEDGERENTRIES entry after the first adds a row before
                                    ' reading its allocations.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = x0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                        sAmount = x0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                    Catch ex As Exception

                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = x0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception

                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName 'ledgers TO
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory 'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre 'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                End If
                                ' The value left here, together with allledgerRowsCount, decides
                                ' how the inventory pass below starts.
                                rowsCount = rowsCount + 1
                            Next


                            Dim inventoryEntries As XmlNodeList     '-------Take All Ledger Nodes for cost category
                            ' Third pass: accounting allocations inside each inventory entry,
                            ' handled like ledger entries.
                            inventoryEntries = xNodes.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")      '-----------------

                            Dim inventoryEntriesRow As Integer = 0
                            ' The test uses the counts of both ledger loops above. The first
                            ' inventory allocation fills the last row only when neither loop found
                            ' any entry.
                            For Each inventx0tx As XmlNode In inventoryEntries
                                'Finds all the node by name that matches

                                If rowsCount = 0 And allledgerRowsCount = 0 Then             'Transaction is FROM
                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = inventx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger
                                        sAmount = inventx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount

                                    Catch ex As Exception
                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = inventx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception
                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception
                                                End Try

                                                ' Only reached for a voucher with no entries in
                                                ' either ledger list, so the header row is still
                                                ' unfilled.
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName    'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                Else

                                    ' With any ledger entry already seen, each inventory
                                    ' allocation adds its own row.
                                    Dgv_Display.Rows.Add()
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                    Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty

                                    Dim sLedgerName As String = ""
                                    Dim sAmount As String = ""

                                    Try
                                        sLedgerName = inventx0tx.SelectSingleNode("LEDGERNAME").InnerText   'Ledger 'ledgers TO
                                        sAmount = inventx0tx.SelectSingleNode("AMOUNT").InnerText          'Amount


                                    Catch ex As Exception

                                    End Try
                                    Dim allallocation As XmlNodeList
                                    allallocation = inventx0tx.SelectNodes("CATEGORYALLOCATIONS.LIST")     ''-----CostCategory

                                    Dim costCentreRows As Integer = 0
                                    For Each xTransAll As XmlNode In allallocation
                                        Dim sCostCategory As String = ""

                                        Try
                                            sCostCategory = xTransAll.SelectSingleNode("CATEGORY").InnerText       'CostCategory
                                        Catch ex As Exception

                                        End Try

                                        Dim allCostCentre As XmlNodeList
                                        allCostCentre = xTransAll.SelectNodes("COSTCENTREALLOCATIONS.LIST")     '-----CostCategory

                                        For Each xTransCostCen As XmlNode In allCostCentre

                                            Dim sCostCentre As String = ""
                                            Dim sAllAmount As String = ""
                                            If costCentreRows = 0 Then
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText      'CostCentre
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText     ' amount

                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount


                                            Else
                                                Dgv_Display.Rows.Add()
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = dDate1 'voucher Date 
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = sVoucherType
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = sVoucherNumber
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = sParty
                                                Try
                                                    sCostCentre = xTransCostCen.SelectSingleNode("NAME").InnerText
                                                    sAllAmount = xTransCostCen.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try

                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = sLedgerName     'sPartyLedgerName
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = sCostCategory
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = sCostCentre
                                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = sAllAmount

                                            End If
                                            costCentreRows = costCentreRows + 1
                                        Next

                                    Next

                                End If
                                ' Counts inventory allocations on top of the LEDGERENTRIES count.
                                rowsCount = rowsCount + 1
                            Next
                        End If
                    End If

                Next
            Catch ex As Exception
                ' Any error that escapes the parsing loop lands here. The message shows the
                ' exception text and the method exits without building a sheet. Rows added before
                ' the error stay in the grid, and the form is not closed.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End Try

            '__________________Moving Dr or Cr Amount to seperate columns__________________
            Try

                ' Runs over every grid row after parsing. Only rows with a value in column 6 are
                ' changed.
                For i = 0 To Dgv_Display.Rows.Count - 1
                    If Dgv_Display.Rows(i).Cells(6).Value IsNot Nothing Then

                        Dim sVal As String
                        Dim sVal1 As String
                        Dim sChar As Char
                        ' sVal keeps the original text for the sign test; sVal1 is stripped to
                        ' digits and dots for display.
                        sVal = Dgv_Display.Rows(i).Cells(6).Value
                        sVal1 = Dgv_Display.Rows(i).Cells(6).Value

                        If sVal1 <> Nothing Then
                            ' For Each walks the string value sVal1 held when the loop began.
                            ' Reassigning sVal1 inside the loop does not change which characters
                            ' are visited.
                            For Each sChar In sVal1
                                Select Case sChar
                                    Case "0"c To "9"c, "."c
                                        ' Do nothing - number and dot allowed
                                    Case Else

                                        ' Replace removes every occurrence of the character at
                                        ' once. Worked case: "-1,234.50" drops '-' and ',' and
                                        ' becomes "1234.50"; a later visit to a character already
                                        ' removed changes nothing.
                                        sVal1 = sVal1.Replace(sChar, String.Empty)

                                End Select
                            Next sChar
                        End If
                        ' The sign is read from the unstripped text. Worked case: "-1,234.50" puts
                        ' "1234.50" in column 6 and clears column 7, while "2500.00" clears column
                        ' 6 and puts "2500.00" in column 7. Any text containing a minus anywhere
                        ' counts as negative.
                        If sVal.Contains("-") Then

                            ' The stripped amount stays a String, so the sheet receives text that
                            ' Excel interprets when it is pasted.
                            Dgv_Display.Rows(i).Cells(6).Value = CStr(sVal1)
                            Dgv_Display.Rows(i).Cells(7).Value = ""
                        Else
                            ' Non-negative amounts move to column 7 and column 6 is cleared, so
                            ' each row has its amount in exactly one of the two columns.
                            Dgv_Display.Rows(i).Cells(6).Value = ""
                            Dgv_Display.Rows(i).Cells(7).Value = CStr(sVal1)
                        End If
                    End If

                Next

                '======================Removing the empty rows===================================
                For i = Dgv_Display.Rows.Count - 1 To 0 Step -1

                    ' A row whose ledger cell was never written is removed. These are header rows
                    ' whose first entry had no cost centre, and rows added for entries or
                    ' allocations without any. What remains is one row per cost centre that
                    ' carries a ledger name.
                    If Dgv_Display.Rows(i).Cells(1).Value Is Nothing Or Dgv_Display.Rows(i).Cells(1).Value Is System.DBNull.Value Then

                        ' The loop runs from the last row down, so RemoveAt shifts only rows
                        ' already checked and no row is skipped. Both loops share one Try, so a
                        ' failure in the amount loop also skips this removal.
                        Dgv_Display.Rows.RemoveAt(i)

                    End If

                Next
            Catch ex As Exception

            End Try

            ' Right-aligns the two amount columns in the grid itself; the sheet gets its own
            ' alignment further down.
            Dgv_Display.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Dgv_Display.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Try
                ' Column 8 holds narration and column 9 holds the party. Both stay only when both
                ' boxes are checked; otherwise the unchecked ones are removed before the headers
                ' and data are copied to the sheet.
                If Chk_PartyLedgerName.Checked = True And Chk_Narration.Checked = True Then
                ElseIf Chk_PartyLedgerName.Checked = True Then
                    ' Party only: narration at index 8 is removed, and the party column moves down
                    ' to index 8.
                    Dgv_Display.Columns.RemoveAt(8)

                ElseIf Chk_Narration.Checked = True Then
                    ' Narration only: the party column at index 9 is removed.
                    Dgv_Display.Columns.RemoveAt(9)

                Else
                    ' Index 9 is removed before index 8. Removing 8 first would shift the party
                    ' column into index 8, and RemoveAt(9) would then hit whatever column follows.
                    Dgv_Display.Columns.RemoveAt(9)
                    Dgv_Display.Columns.RemoveAt(8)
                End If
            Catch ex As Exception

            End Try
            ' GFName is the base name passed to ListOfSheetNames, whose result becomes the new
            ' sheet's name.
            GFName = "Tally_CostCentreTrans"

            ' Checked after clean-up, so vouchers whose rows were all dropped count as no records.
            ' The form closes before any sheet is added.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End If
            ' Worksheets.Add takes Before, After, Count and Type in that order. Passing the active
            ' sheet as After places the new sheet right after it, and Excel activates the added
            ' sheet. Every later ActiveSheet reference therefore means the new sheet.
            Dim rgTDS As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)

            Dim sRFileName As String = GFName
            Dim sSName As String
            Try

                ' A failure in naming or renaming is ignored and the sheet keeps the name Excel
                ' gave it.
                sSName = ListOfSheetNames(sRFileName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sSName
            Catch ex As Exception

            End Try

            Try
                ' Called after the sheet is named and before any data is written; any exception
                ' from it is ignored.
                Delimiters()

            Catch ex As Exception

            End Try

            ' Header text comes from the grid columns left after the removals above, so the sheet
            ' has as many headers as the grid has columns. Excel cells are 1-based, hence i + 1.
            For i = 0 To Dgv_Display.Columns.Count() - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns.Item(i).HeaderText.ToString
            Next

            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlSheet
                ' Makes the whole first row bold; row 1 holds only the headers written above.
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Headers are excluded from the clipboard text because row 1 already holds them.
                ' Only the data rows are copied.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim ddstr As String
                ' GetClipboardContent on a full selection yields the grid as tab-separated Unicode
                ' text, one line per row, in display order.
                ddstr = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The system clipboard is overwritten with the grid text; whatever the user had
                ' there is lost, and it is cleared again after pasting.
                Clipboard.SetText(ddstr, TextDataFormat.UnicodeText)
                ' The target starts at A2 below the headers and spans one row per grid row. Worked
                ' case: 50 grid rows end at sheet row 51. The last column letter comes from
                ' ConvertToLetter for the grid's column count.
                .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                ' Worksheet.Paste puts the clipboard text into the selected range, splitting it
                ' into cells on the tabs and line breaks.
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlSheet)

            '_________________________________________________/"Coloring the Sheet Name and Auto-fitting/----------------------------->

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            ' Autofit runs once here and again at 1951 after the header row is restyled.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit 'Autofitting the cells
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop 'Align cell to the top of the cell
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft 'Align cell to the left of the cell
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft 'Align cell to the left of the cell
            ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
            ' header row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select 'Selecting the Headers
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True 'Freezing the Headers
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select 'Return to Home Cell Position A1
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter 'Center the heading and bold
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'Center the heading and bold
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True 'Center the heading and bold
            ' The second autofit accounts for the bold, centred headers before the width cap
            ' below.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' The For bound is evaluated once at loop entry, so the column count is fixed before
            ' the loop changes any widths.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                ' Columns wider than 80 after autofit are capped at 80, and their text wraps so
                ' long names and narrations stay readable in a narrower column.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next i


            '_____________________________________________________________________________________

            'column(7)__column 7 header name

            Try
                ' Selecting the entire column also takes in the header cell A1, so the right
                ' alignment here replaces both the left alignment set at 1944 and the centring of
                ' the header cell set at 1949.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                ' Columns A to H hold date, ledger, type, number, category, cost centre and the
                ' two amount columns in grid order. The optional columns removed earlier come
                ' after H, so these fixed letters still point at the same data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try

            Try
                ' Applies the workbook's "Comma" cell style to both amount columns, headers
                ' included; a failure is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
            Try
                ' Removes the file the parse fallback may have loaded; any failure to delete is
                ' ignored. This runs only on a path that reaches the end of the export.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            Catch ex As Exception
            End Try
            Try
                ' Both calls share one Try, so an exception from HormoniseColName also skips
                ' HormoniseWorksheetName.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select 'Return to Home Cell Position A1
            ' The form closes once the sheet is finished; the Excel flags are switched back on
            ' right after.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception

            ' Catches any error outside the inner handlers, including failures while adding or
            ' filling the sheet. The exception text is shown and the Excel flags are restored; a
            ' partly built sheet may remain.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' Runs only when control leaves the outer Try or its Catch normally; the Exit Sub paths
        ' above leave before reaching it. It closes the form and restores both Excel flags again.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
