' Exports bank and cash ledger vouchers from an XML and ODBC data source into sheets of the active
' Excel workbook. BankTransactions_Code checks the period and ticks every ledger in the list. It
' then either calls SingleWorkSheet, which gathers all ledgers into one grid and one sheet, or
' runs its own per-ledger loop that builds one sheet per ledger. Both paths send an XML collection
' request for each ledger, clean and parse the reply into the 11-column DGV_Display_BT grid,
' optionally add parent and primary group over ODBC, reduce the amounts to digits, and paste the
' grid through the clipboard. Optional opening and closing balance rows are queried through ADO
' onto a temporary sheet and copied under the data, after which shared steps add filters, log the
' run and apply optional columnar and trend-line formatting. Form-level fields such as Ledger,
' RequestXML, SheetFileName, GFName and TblName carry state from one step to the next, so the
' order of calls matters.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Xml

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

#Region "BankTransaction Code"
    ''' <summary>
    ''' Runs the whole export for the ticked ledgers and then the steps shared by both layouts:
    ''' duplicate-header removal, the combined parent, group and balance step, column cleanup,
    ''' filter, activity log, and columnar and trend-line formatting. The chosen layout decides who
    ''' fills DGV_Display_BT and who creates sheets. Everything after the layout branch works on
    ''' whatever sheet is active when that branch returns.
    ''' </summary>
    Private Sub BankTransactions_Code()

        ' Alerts and redrawing stay off while sheets are added, renamed, sorted and deleted, so
        ' Excel raises no prompts and does not redraw for every Select call. The separate-sheet
        ' branch switches both back on at its end and in its Catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Only the date parts of the two pickers are compared, so the time of day never matters,
        ' and equal dates are accepted as a one-day period. A start after the end stops the run
        ' here, before any ledger is ticked or any request is built.
        If Dtp_StartDate_BT.Value.Date > Dtp_EndDate_BT.Value.Date Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Try
            ' Every entry of the ledger list is ticked before exporting, so CheckedItems in both
            ' layouts covers the whole list whatever the user had ticked. Errors from
            ' SetItemChecked are ignored, and an empty list leaves nothing to export.
            For index As Integer = 0 To Chk_Grpledger_BT.Items.Count - 1
                Chk_Grpledger_BT.SetItemChecked(index, True)
            Next
        Catch ex As Exception
        End Try

        ' An unticked separate-sheet option sends everything to one combined sheet built by
        ' SingleWorkSheet. A ticked one runs the per-ledger loop below.
        If Chk_SeperateWorkSheet.Checked = False Then
            ' Even when SingleWorkSheet stops early with a message and Exit Sub, control returns
            ' here and the shared steps after the layout branch still run.
            SingleWorkSheet()
            '''''''''''''''''''''SINGLE WORKSHEET CODE'''''''''''''''''''''''
        Else
            '''''''''''''''''''''SEPERATE WORKSHEET CODE''''''''''''''''''''
            Try
                ' The progress display is started once for the whole loop. STartProgressBar is
                ' called again for each ledger after its reply arrives, and EndProgressBar is
                ' called where the loop stops early.
                StartProgressBar1()

                ' Despite its name, IpAddress holds the reply text for the current ledger. It is
                ' declared outside the loop, so after the loop it still holds the last ledger's
                ' reply, which the final check reads.
                Dim IpAddress As String = Nothing
                ' RequestXML is a form-level field. It is cleared once here and rebuilt from
                ' scratch for every ledger before Response_TallyRequest is called.
                RequestXML = Nothing

                ' Each ledger is handled from start to finish (request, parse, grid, sheet,
                ' optional balance rows) before the next one begins. A failure in several of these
                ' steps ends the whole loop rather than skipping one ledger.
                For Each itms In Chk_Grpledger_BT.CheckedItems

                    ' Ledger is a form-level field, not a local. The sheet name and the balance
                    ' queries later in this iteration read it, so it must hold the current ledger
                    ' before any of them run.
                    Ledger = itms.ToString

                    ' The ledger name is placed inside an XML request, so '&' must become "&amp;".
                    ' Quotes and apostrophes are stripped only when the name also contains '&'.
                    ' For example "Cash & Bank" becomes "Cash &amp; Bank". The escaped form stays
                    ' in the shared Ledger field; the sheet name and the ODBC queries below turn
                    ' "&amp;" back into '&'.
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

                    ' This Try covers building and sending the request only. Parsing failures
                    ' further down are handled separately and never reach the connection message
                    ' below.
                    Try
                        ' Dates are sent as day/month/year without zero padding and wrapped in
                        ' double quotes, for example 5 April 2023 becomes "5/4/2023". CHILDOF
                        ' limits the collection to vouchers of this one ledger. FETCH names the
                        ' entry lists read below.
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
                                         "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_BT.Value.Day & "/" & Dtp_StartDate_BT.Value.Month & "/" & Dtp_StartDate_BT.Value.Year & """</SVFROMDATE>" & _
                                         "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate_BT.Value.Day & "/" & Dtp_EndDate_BT.Value.Month & "/" & Dtp_EndDate_BT.Value.Year & """</SVTODATE>" & _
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

                        ' Cleared before the call, so the check further down can never see the
                        ' previous ledger's reply. If Response_TallyRequest throws, the Catch
                        ' below ends the run anyway.
                        IpAddress = Nothing

                        ' RequestXML already holds this ledger's request when
                        ' Response_TallyRequest is called. Whatever it returns is the text that is
                        ' cleaned, checked for Nothing and parsed below.
                        IpAddress = Response_TallyRequest()

                        Try
                            ' Every '?' in the reply is removed, wherever it occurs. A Nothing
                            ' reply makes Replace throw; the empty Catch keeps it Nothing, so the
                            ' empty-reply check below ends the run.
                            IpAddress = IpAddress.Replace("?", "")
                        Catch ex As Exception

                        End Try

                        Try
                            ' HttpReplace is called once inside this Try and once right after it,
                            ' each time in its own empty Catch, so a failure there never stops the
                            ' export.
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception
                        ' A failure while building or sending the request ends the whole run, not
                        ' just this ledger.
                        EndProgressBar()
                        ' The message carries the exception text. Exit Sub then leaves
                        ' BankTransactions_Code entirely, so no later ledger is exported and the
                        ' shared steps after the layout branch do not run.
                        MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    ' Progress is restarted for each ledger after its reply arrives, whereas
                    ' StartProgressBar1 ran only once before the loop.
                    STartProgressBar()

                    ' An empty reply ends the run. Ledgers after this one are not exported, and
                    ' the per-ledger cleanup below is skipped.
                    If IpAddress = Nothing Then
                        EndProgressBar()
                        Exit Sub
                    End If


                    '''''''''''''''''''''''''MODIFY XML FILE''''''''''''''''''''''''''''
                    Try
                        Dim strs As String = IpAddress

                        ' Encoded CR, LF and quote entities are removed before parsing. Multi-line
                        ' narrations therefore end up on one line, and embedded quotes disappear
                        ' from names and narrations.
                        Dim myRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                        ' Regex.Replace removes every match in one pass. The alternation lists the
                        ' CR LF pair first, so the pair is removed as one unit and nothing is put
                        ' in its place: "Paid&#13;&#10;rent" becomes "Paidrent". The match runs on
                        ' the raw text before parsing, so these entities never become real
                        ' characters.
                        Dim output As String = myRegex.Replace(strs, "")
                        IpAddress = output

                    Catch ex As Exception

                    End Try

                    ' The control character is turned into a space rather than removed, so the
                    ' words on either side of it stay apart. A reply that is Nothing cannot reach
                    ' this point because of the check above.
                    Try
                        '''''''''''''''''''''ASCII 5 IS PARAGRAPH RECOGNISATION SYMBOL''''''''''''''''''''''''''''
                        IpAddress = IpAddress.Replace(ChrW(5), " ")
                    Catch ex As Exception

                    End Try
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    '''''''''''''''''''''''''''''''''''''''''''''
                    ''''''''START XML READER CODE'''''''''''''''
                    '''''''''''''''''''''''''''''''''''''''''''''

                    DGV_Display_BT.Rows.Clear()

                    ' The grid was cleared just above, so each ledger's sheet receives only that
                    ' ledger's vouchers.
                    Try
                        ' A fresh XmlDocument is made for each ledger and dropped when this
                        ' ledger's Try ends.
                        Dim objXmlDocument As New XmlDocument
                        Try
                            ' The reply is parsed from memory first. The file route in the Catch
                            ' is used only when this parse throws.
                            objXmlDocument.Load(New IO.StringReader(IpAddress))
                        Catch ex As Exception
                            ' On a parse failure the reply is handed to GetNewXMLFile, and the
                            ' document is then loaded from test_Db.XML under
                            ' pfFolderPath\PRISAREX\T_CAAT. If that load also throws, the outer
                            ' Catch skips every voucher of this ledger, which leaves an empty grid
                            ' and therefore no sheet.
                            GetNewXMLFile(IpAddress)
                            objXmlDocument.Load(pfFolderPath & "\PRISAREX\T_CAAT" & "\test_Db.XML")
                        End Try

                        Dim objXmlNodeList As XmlNodeList
                        Dim objXmlNode As XmlNode

                        ' The header locals live outside the voucher loop but are reset at the top
                        ' of each pass, so every voucher starts from the same defaults.
                        Dim Vrc_Date As String = ""
                        Dim Vt_Type As String = ""
                        Dim Vt_No As String = ""
                        Dim Pty_Name As String = ""
                        Dim Narr As String = Nothing
                        Dim RowPopulateDate As String = Nothing
                        ' The default "NO" means a voucher whose ISOPTIONAL cannot be read keeps
                        ' its plain number.
                        Dim OptionalStatus As String = "NO"

                        ' The XPath is absolute, so only VOUCHER elements under
                        ' ENVELOPE/BODY/DATA/COLLECTION are read.
                        objXmlNodeList = objXmlDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                        ' Vouchers are appended in document order, so the grid and the sheet list
                        ' them in the order the reply gives until a later sort changes it.
                        For Each objXmlNode In objXmlNodeList

                            ' Fields are reset for each voucher. A node missing from this voucher
                            ' then leaves an empty cell instead of the previous voucher's value.
                            Vrc_Date = ""
                            Vt_Type = ""
                            Vt_No = ""
                            Pty_Name = ""
                            Narr = Nothing
                            RowPopulateDate = Nothing
                            OptionalStatus = "NO"

                            ' The four fields share one Try. If VOUCHERTYPENAME is missing, the
                            ' type, number and optional flag all stay empty. A missing ISOPTIONAL
                            ' leaves the other three set. Optional vouchers carry the prefix, for
                            ' example "(Optional)12".
                            Try
                                ' DATE is read as eight characters in year, month, day order,
                                ' since the substrings below take the year from 0, the month from
                                ' 4 and the day from 6, for example "20230405".
                                Vrc_Date = objXmlNode.SelectSingleNode("DATE").InnerText
                                Vt_Type = objXmlNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                Vt_No = objXmlNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                                OptionalStatus = objXmlNode.SelectSingleNode("ISOPTIONAL").InnerText
                                ' Both sides go through LCase, so "Yes", "YES" and "yes" all mark
                                ' the voucher as optional.
                                If LCase(OptionalStatus) = LCase("Yes") Then
                                    Vt_No = "(Optional)" & Vt_No
                                End If
                            Catch ex As Exception

                            End Try

                            Try
                                ' A voucher without PARTYNAME makes SelectSingleNode return
                                ' Nothing. Reading InnerText then throws, and the empty Catch
                                ' leaves Pty_Name as "".
                                Pty_Name = objXmlNode.SelectSingleNode("PARTYNAME").InnerText
                            Catch ex As Exception

                            End Try

                            Try
                                ' Narr stays Nothing when the voucher has no NARRATION, so the
                                ' narration cell of the first row gets no value.
                                Narr = objXmlNode.SelectSingleNode("NARRATION").InnerText

                            Catch ex As Exception

                            End Try

                            Try
                                ' The row date is built from three parts joined by spaces: the
                                ' day, the result of getMonthName for the two-digit month, and the
                                ' year. For "20230405" these are "05", getMonthName("04") and
                                ' "2023". If CDate rejects the day/month/year text, the Catch
                                ' builds the same display string, so the row still receives it.
                                If Vrc_Date IsNot Nothing Or Vrc_Date <> "" Then
                                    RowPopulateDate = CDate(Vrc_Date.Substring(6, 2) & "/" & Vrc_Date.Substring(4, 2) & "/" & Vrc_Date.Substring(0, 4))
                                    RowPopulateDate = Vrc_Date.Substring(6, 2) & " " & getMonthName(Vrc_Date.Substring(4, 2)) & " " & Vrc_Date.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                RowPopulateDate = Vrc_Date.Substring(6, 2) & " " & getMonthName(Vrc_Date.Substring(4, 2)) & " " & Vrc_Date.Substring(0, 4)
                            End Try

                            ' Payroll vouchers are laid out one row per pay head, taken from the
                            ' employee entries. All other vouchers get one row per ledger entry.
                            If LCase(Vt_Type) = LCase("payroll") Then
                                ''''''''PAYROLL CODE''''''''''''
                                Dim Position As Integer
                                ' Position is the grid index of this voucher's first row. The
                                ' pay-head search and the Salary Payable totals look only from
                                ' here down.
                                Position = DGV_Display_BT.RowCount

                                ' Any exception inside a payroll voucher is caught here. That
                                ' abandons the voucher's remaining rows and its balancing row, and
                                ' the voucher loop carries on with the next voucher.
                                Try
                                    Try
                                        ' Refresh and ColumnCount sit in their own Try, so a
                                        ' failure there does not stop the row from being added.
                                        ' When the grid already has 11 columns, the assignment
                                        ' changes nothing.
                                        DGV_Display_BT.Refresh()
                                        ' ColumnCount is set to 11 before every added row. Columns
                                        ' 0 to 10 hold date, ledger or pay head, voucher type,
                                        ' voucher number, debit, credit, party, narration, parent,
                                        ' primary group and transaction type.
                                        DGV_Display_BT.ColumnCount = 11
                                    Catch ex As Exception

                                    End Try

                                    ' Rows.Add appends one row, and every following write
                                    ' addresses RowCount - 1, so all writes below land on the row
                                    ' just added.
                                    DGV_Display_BT.Rows.Add()
                                    ' Only date, voucher type, voucher number, party and narration
                                    ' are set here. Column 1 and the amount columns are filled
                                    ' from the first pay head of the first employee.
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = RowPopulateDate
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = Vt_Type
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = Vt_No
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = Pty_Name
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(7).Value = Narr

                                    Dim objXmlNodeList1 As XmlNodeList
                                    Dim objXmlNode1 As XmlNode

                                    ' The first employee's pay heads fill the voucher's first row
                                    ' and add one row per further pay head. Later employees either
                                    ' add into an existing pay-head row or get a new row.
                                    objXmlNodeList1 = objXmlNode.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")

                                    ' lcount counts the employee entries of this voucher. The
                                    ' value 0 marks the first employee, whose pay heads lay out
                                    ' the rows that later employees add into.
                                    Dim lcount As Integer = 0

                                    For Each objXmlNode1 In objXmlNodeList1
                                        If lcount = 0 Then
                                            Dim t_ledgerxml4 As XmlNodeList
                                            Dim t_ledgernodeList4 As XmlNode
                                            ' The path is relative to the current employee entry,
                                            ' so only that employee's pay-head allocations are
                                            ' returned.
                                            t_ledgerxml4 = objXmlNode1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                            ' Newcount2 counts the pay heads of the first
                                            ' employee. At 0 the voucher's first row is reused,
                                            ' and every later pay head adds a row.
                                            Dim Newcount2 As Integer = 0
                                            ' PayHead4 and Amount1 are declared once per employee,
                                            ' outside the pay-head loop. When a pay head lacks
                                            ' PAYHEADNAME or AMOUNT, the failed read leaves the
                                            ' previous pay head's text in place. For the first pay
                                            ' head they stay "".
                                            Dim PayHead4 As String = ""
                                            Dim Amount1 As String = ""

                                            For Each t_ledgernodeList4 In t_ledgerxml4


                                                If Newcount2 = 0 Then
                                                    Try
                                                        PayHead4 = t_ledgernodeList4.SelectSingleNode("PAYHEADNAME").InnerText
                                                        Amount1 = t_ledgernodeList4.SelectSingleNode("AMOUNT").InnerText

                                                    Catch ex As Exception

                                                    End Try

                                                    ' The pay-head name goes into column 1, the column
                                                    ' where ledger rows keep their ledger name.
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = PayHead4

                                                    ' Amounts containing '-' go to column 4 (debit) and
                                                    ' all others go to column 5 (credit). When the text
                                                    ' contains '=', only the part between the first and
                                                    ' second '=' is kept, with the currency prefix
                                                    ' stripped. For example "-1500.00" gives 1500.00 in
                                                    ' column 4 and "500" gives 500 in column 5.
                                                    If Amount1.Contains("-") Then
                                                        If Amount1.Contains("=") Then

                                                            Dim strarray() As String
                                                            ' Split on '=' returns every part. Index 1 is the
                                                            ' text between the first and the second '=', and a
                                                            ' value with a single '=' has just two parts. For
                                                            ' example "a=-₹ 250" splits into "a" and "-₹ 250",
                                                            ' and the Replace then leaves "250".
                                                            strarray = Amount1.Split("=")

                                                            ' If the second part does not start with the exact
                                                            ' text "-₹ ", it is stored unchanged. The digit
                                                            ' filter after parsing then strips any remaining
                                                            ' signs and letters from column 4.
                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")

                                                        Else
                                                            ' Without '=', every '-' in the text is removed, not
                                                            ' only a leading one. For example "-1500.00" gives
                                                            ' "1500.00".
                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                                        End If
                                                    Else
                                                        If Amount1.Contains("=") Then
                                                            Dim strarray() As String
                                                            strarray = Amount1.Split("=")

                                                            ' The credit side strips " ₹ " with a leading space
                                                            ' instead. For example "a= ₹ 500" leaves "500".
                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")
                                                        Else
                                                            ' A plain credit amount is stored exactly as read,
                                                            ' as text. The cleanup pass further down removes
                                                            ' anything that is not a digit or '.'.
                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = Amount1
                                                        End If

                                                    End If


                                                Else
                                                    Try
                                                        DGV_Display_BT.Refresh()
                                                        DGV_Display_BT.ColumnCount = 11
                                                    Catch ex As Exception

                                                    End Try

                                                    ' Each further pay head of the first employee gets
                                                    ' its own row. It repeats date, voucher type, number
                                                    ' and party, but the narration cell stays empty.
                                                    DGV_Display_BT.Rows.Add()
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = RowPopulateDate
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = Vt_Type
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = Vt_No
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = Pty_Name

                                                    Try
                                                        ' The pay head is read only after its row exists. A
                                                        ' failed read therefore writes the previous pay
                                                        ' head's name and amount into this new row.
                                                        PayHead4 = t_ledgernodeList4.SelectSingleNode("PAYHEADNAME").InnerText
                                                        Amount1 = t_ledgernodeList4.SelectSingleNode("AMOUNT").InnerText

                                                    Catch ex As Exception

                                                    End Try

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = PayHead4

                                                    ' The same sign and '=' rules as for the first pay
                                                    ' head decide between column 4 and column 5.
                                                    If Amount1.Contains("-") Then
                                                        If Amount1.Contains("=") Then

                                                            Dim strarray() As String
                                                            strarray = Amount1.Split("=")

                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")

                                                        Else
                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                                        End If
                                                    Else
                                                        If Amount1.Contains("=") Then

                                                            Dim strarray() As String
                                                            strarray = Amount1.Split("=")

                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")

                                                        Else
                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = Amount1

                                                        End If
                                                    End If

                                                End If

                                                ' The count rises after each pay head, so only the
                                                ' very first pay head of the first employee reuses
                                                ' the voucher's first row.
                                                Newcount2 = Newcount2 + 1
                                            Next

                                        Else
                                            '''FIND OUT EXISTING AND ADD NEW COLUMN STARTS''''
                                            Dim t_ledgerxml4 As XmlNodeList
                                            Dim t_ledgernodeList4 As XmlNode
                                            t_ledgerxml4 = objXmlNode1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                            Dim Newcount2 As Integer = 0
                                            Dim PayHead4 As String = ""
                                            Dim Amount1 As String = ""

                                            ' Later employees never reuse the first row. Each of
                                            ' their pay heads is either merged into a matching row
                                            ' of this voucher or appended as a new row.
                                            For Each t_ledgernodeList4 In t_ledgerxml4

                                                Try
                                                    ' As for the first employee, a missing PAYHEADNAME
                                                    ' or AMOUNT keeps the previous pay head's text in
                                                    ' these variables.
                                                    PayHead4 = t_ledgernodeList4.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Amount1 = t_ledgernodeList4.SelectSingleNode("AMOUNT").InnerText

                                                Catch ex As Exception

                                                End Try


                                                ' CheckStatus and CheckedRowNum are reset for each
                                                ' pay head, so a match found for one pay head never
                                                ' carries over to the next.
                                                Dim CheckStatus As Boolean = False
                                                Dim CheckedRowNum As Integer = 0

                                                ' Only rows of the current voucher, from Position
                                                ' onward, are searched for a row with the same
                                                ' pay-head name. This keeps a pay head from merging
                                                ' into an earlier voucher's rows.
                                                For RwsCnt As Integer = Position To DGV_Display_BT.RowCount - 1
                                                    ' Exit For stops at the first row whose column 1
                                                    ' equals the pay-head name. When two rows of this
                                                    ' voucher share a name, only the upper one receives
                                                    ' the sum.
                                                    If DGV_Display_BT.Rows(RwsCnt).Cells(1).Value = PayHead4 Then
                                                        CheckStatus = True
                                                        CheckedRowNum = RwsCnt
                                                        Exit For
                                                    Else
                                                        CheckStatus = False

                                                    End If
                                                Next

                                                If CheckStatus = True Then
                                                    ' The sign of the new amount alone picks the column,
                                                    ' whichever column the existing row used. An
                                                    ' existing credit of 500 plus "-200" puts 200 in
                                                    ' that row's debit cell and keeps the 500 credit, so
                                                    ' one row can carry both.
                                                    If Amount1.Contains("-") Then

                                                        If Amount1.Contains("=") Then

                                                            Dim strarray() As String
                                                            strarray = Amount1.Split("=")

                                                            ' A matching pay head is summed into its existing
                                                            ' row. CDec keeps the decimal part, so "1500.50"
                                                            ' adds 1500.50. An empty cell counts as 0. For example,
                                                            ' an existing 1200 plus "-300" leaves 1500 in column
                                                            ' 4.
                                                            DGV_Display_BT.Rows(CheckedRowNum).Cells(4).Value = CDec(DGV_Display_BT.Rows(CheckedRowNum).Cells(4).Value) + CDec(strarray(1).Replace("-₹ ", ""))

                                                        Else
                                                            ' A value that CDec cannot convert throws. The
                                                            ' payroll Catch then drops the rest of this voucher,
                                                            ' including its balancing row.
                                                            DGV_Display_BT.Rows(CheckedRowNum).Cells(4).Value = CDec(DGV_Display_BT.Rows(CheckedRowNum).Cells(4).Value) + CDec(Amount1.Replace("-", ""))
                                                        End If
                                                    Else

                                                        If Amount1.Contains("=") Then

                                                            Dim strarray() As String
                                                            strarray = Amount1.Split("=")

                                                            DGV_Display_BT.Rows(CheckedRowNum).Cells(5).Value = CDec(DGV_Display_BT.Rows(CheckedRowNum).Cells(5).Value) + CDec(strarray(1).Replace(" ₹ ", ""))


                                                        Else
                                                            DGV_Display_BT.Rows(CheckedRowNum).Cells(5).Value = CDec(DGV_Display_BT.Rows(CheckedRowNum).Cells(5).Value) + CDec(Amount1)

                                                        End If
                                                    End If

                                                Else

                                                    Try
                                                        DGV_Display_BT.Refresh()
                                                        DGV_Display_BT.ColumnCount = 11
                                                    Catch ex As Exception

                                                    End Try

                                                    ' A pay head that no row of this voucher carries yet
                                                    ' becomes a new row at the bottom of the grid, after
                                                    ' the rows already added for the voucher.
                                                    DGV_Display_BT.Rows.Add()
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = RowPopulateDate
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = Vt_Type
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = Vt_No
                                                    ' Rows added for a later employee's new pay head get
                                                    ' no party name or narration.
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = PayHead4

                                                    If Amount1.Contains("-") Then

                                                        If Amount1.Contains("=") Then

                                                            Dim strarray() As String
                                                            strarray = Amount1.Split("=")

                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")


                                                        Else
                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")

                                                        End If
                                                    Else

                                                        If Amount1.Contains("=") Then

                                                            Dim strarray() As String
                                                            strarray = Amount1.Split("=")

                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")

                                                        Else
                                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = Amount1

                                                        End If

                                                    End If

                                                End If

                                            Next
                                        End If

                                        ' The count rises after each employee, so only the first
                                        ' employee lays out rows and every later one merges or
                                        ' appends.
                                        lcount = lcount + 1
                                    Next

                                    ''''''''''''''''''''''''SALARY PAYABLE START'''''''''''''''''''''''''''''''''''

                                    Dim CheckStatus1 As Boolean = False
                                    ' When this voucher has no row named Salary Payable (compared
                                    ' case-insensitively), a balancing row is added. Its credit is
                                    ' total debits minus total credits over the voucher's rows.
                                    ' For example debits 10000 + 2000 and credits 1500 give 10500.
                                    For RwsCnt1 As Integer = Position To DGV_Display_BT.RowCount - 1
                                        ' Only rows from Position onward are checked, so a Salary
                                        ' Payable row of an earlier voucher does not stop this
                                        ' voucher from getting its own.
                                        If LCase(DGV_Display_BT.Rows(RwsCnt1).Cells(1).Value) = LCase("Salary Payable") Then
                                            CheckStatus1 = True
                                            Exit For
                                        End If
                                    Next

                                    If CheckStatus1 = False Then
                                        Try
                                            DGV_Display_BT.Refresh()
                                            DGV_Display_BT.ColumnCount = 11
                                        Catch ex As Exception

                                        End Try

                                        ' The balancing row takes the voucher's date, type and
                                        ' number, but no party or narration.
                                        DGV_Display_BT.Rows.Add()
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = RowPopulateDate
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = Vt_Type
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = Vt_No

                                        ' Both totals start at zero. GrossTot sums column 4
                                        ' (debit) and GrossTot1 sums column 5 (credit) across this
                                        ' voucher's rows.
                                        Dim GrossTot As Decimal = 0.0
                                        Dim GrossTot1 As Decimal = 0.0

                                        ' The sum includes the balancing row just added. Its cells
                                        ' are still empty at this point, so they count as 0.
                                        For RwsCnt As Integer = Position To DGV_Display_BT.RowCount - 1
                                            ' Amount cells hold text, so adding them to a Decimal
                                            ' relies on Visual Basic's late-bound conversion. A
                                            ' cell holding text that is not a number throws, and
                                            ' the payroll Catch then skips the rest of this step.
                                            GrossTot = GrossTot + DGV_Display_BT.Rows(RwsCnt).Cells(4).Value
                                            GrossTot1 = GrossTot1 + DGV_Display_BT.Rows(RwsCnt).Cells(5).Value
                                        Next

                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = "Salary Payable"

                                        ' When credits exceed debits, the difference goes into the
                                        ' debit column instead. For example, debits 800 and
                                        ' credits 1000 give Debit 200.
                                        If GrossTot - GrossTot1 < 0 Then
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = GrossTot1 - GrossTot
                                        Else
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = GrossTot - GrossTot1
                                        End If

                                        ' A zero difference means the voucher already balances.
                                        ' The row just added, which received 0 in column 5 above,
                                        ' is removed again, so balanced vouchers get no Salary
                                        ' Payable line.
                                        If GrossTot - GrossTot1 = 0 Then
                                            DGV_Display_BT.Rows.RemoveAt(DGV_Display_BT.RowCount - 1)
                                        End If

                                    End If

                                    ''''''''''''''''''''''''SALARY PAYABLE END'''''''''''''''''''''''''''''''''''''


                                Catch ex As Exception

                                End Try

                            Else
                                '''''''''NORMAL VOUCHER CODE''''''''''''''''

                                Try
                                    ' Refresh and ColumnCount are guarded the same way as for
                                    ' payroll rows.
                                    DGV_Display_BT.Refresh()
                                    DGV_Display_BT.ColumnCount = 11
                                Catch ex As Exception

                                End Try

                                ' A non-payroll voucher starts with one row carrying the header
                                ' fields. The first ledger entry found fills in its name and
                                ' amount.
                                DGV_Display_BT.Rows.Add()
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = RowPopulateDate
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = Vt_Type
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = Vt_No
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = Pty_Name
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(7).Value = Narr

                                Dim objXmlNodeList1 As XmlNodeList
                                Dim objXmlNode1 As XmlNode

                                '''BANK NODE '''

                                objXmlNodeList1 = objXmlNode.SelectNodes("LEDGERENTRIES.LIST")

                                ' lcount is shared by three lists read in order
                                ' (LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST, then the inventory
                                ' accounting allocations) and is never reset between them. Only
                                ' the very first entry found across all three fills the voucher's
                                ' first row; every later entry, in any list, adds a row.
                                Dim lcount As Integer = 0

                                For Each objXmlNode1 In objXmlNodeList1

                                    ' The first LEDGERENTRIES.LIST entry fills the voucher's first
                                    ' row, which already carries party and narration. Each further
                                    ' entry gets its own row with the party but without the
                                    ' narration.
                                    If lcount = 0 Then
                                        ' Ledger_Name and Amt are declared inside the branch, so
                                        ' unlike the payroll locals they restart as "" for each
                                        ' entry. A missing node then leaves the cell empty rather
                                        ' than repeating an earlier value.
                                        Dim Ledger_Name As String = ""
                                        Dim Amt As String = ""

                                        Try
                                            Ledger_Name = objXmlNode1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = objXmlNode1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledger_Name

                                        ' As with pay heads, text containing '-' goes to the debit
                                        ' column 4 and anything else to the credit column 5.
                                        If Amt.Contains("-") Then
                                            If Amt.Contains("=") Then

                                                Dim strarray() As String
                                                strarray = Amt.Split("=")

                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Amt.Contains("=") Then

                                                Dim strarray() As String
                                                strarray = Amt.Split("=")

                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = Amt
                                            End If

                                        End If

                                    Else
                                        Try
                                            DGV_Display_BT.Refresh()
                                            DGV_Display_BT.ColumnCount = 11
                                        Catch ex As Exception

                                        End Try

                                        ' Each further entry gets a fresh row that repeats date,
                                        ' type, number and party.
                                        DGV_Display_BT.Rows.Add()
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = RowPopulateDate

                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = Vt_Type

                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = Vt_No
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = Pty_Name
                                        Dim BillName As String = ""
                                        Dim BillAmt As String = ""

                                        Try
                                            ' BillName and BillAmt are local to this branch, so a
                                            ' missing node gives "" for this row only.
                                            BillName = objXmlNode1.SelectSingleNode("LEDGERNAME").InnerText
                                            BillAmt = objXmlNode1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = BillName

                                        If BillAmt.Contains("-") Then
                                            If BillAmt.Contains("=") Then

                                                Dim strarray() As String
                                                strarray = BillAmt.Split("=")

                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = BillAmt.Replace("-", "")
                                            End If
                                        Else
                                            If BillAmt.Contains("=") Then

                                                Dim strarray() As String
                                                strarray = BillAmt.Split("=")

                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = BillAmt
                                            End If

                                        End If

                                    End If

                                    lcount = lcount + 1

                                Next

                                ''''' GST NODE START''''''
                                Try
                                    Dim objXmlNode4 As XmlNodeList
                                    ' These entries are read whether or not LEDGERENTRIES.LIST had
                                    ' any, and each one also reports a transaction type into
                                    ' column 10.
                                    objXmlNode4 = objXmlNode.SelectNodes("ALLLEDGERENTRIES.LIST")

                                    For Each outerObjNode4 As XmlNode In objXmlNode4

                                        ' This branch runs only when LEDGERENTRIES.LIST gave no
                                        ' entries, because lcount is already above 0 otherwise. In
                                        ' that case the first entry here fills the voucher's first
                                        ' row.
                                        If lcount = 0 Then
                                            Dim Ledger_Name As String = ""
                                            Dim Amt As String = ""

                                            Try
                                                Ledger_Name = outerObjNode4.SelectSingleNode("LEDGERNAME").InnerText
                                                Amt = outerObjNode4.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledger_Name

                                            If Amt.Contains("-") Then
                                                If Amt.Contains("=") Then

                                                    Dim strarray() As String
                                                    strarray = Amt.Split("=")

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                                End If
                                            Else
                                                If Amt.Contains("=") Then

                                                    Dim strarray() As String
                                                    strarray = Amt.Split("=")

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = Amt
                                                End If

                                            End If

                                            '''TRANSACTION TYPE CODE'''
                                            Dim TrnType As String = Nothing

                                            Try
                                                ' The transaction type is read only for
                                                ' ALLLEDGERENTRIES.LIST entries. Rows from the other
                                                ' lists leave column 10 empty.
                                                TrnType = outerObjNode4.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                            Catch ex As Exception

                                            End Try

                                            ' TrnType stays Nothing when the entry has no bank
                                            ' allocation or transaction type, so the cell gets no
                                            ' value.
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(10).Value = TrnType

                                        Else
                                            ' Every further entry of this list adds its own row,
                                            ' with the party but without the narration.
                                            Try
                                                DGV_Display_BT.Refresh()
                                                DGV_Display_BT.ColumnCount = 11
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display_BT.Rows.Add()
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = RowPopulateDate
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = Vt_Type
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = Vt_No
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = Pty_Name

                                            Dim BillName As String = ""
                                            Dim BillAmt As String = ""

                                            Try
                                                BillName = outerObjNode4.SelectSingleNode("LEDGERNAME").InnerText
                                                BillAmt = outerObjNode4.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = BillName

                                            If BillAmt.Contains("-") Then
                                                If BillAmt.Contains("=") Then

                                                    Dim strarray() As String
                                                    strarray = BillAmt.Split("=")

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = BillAmt.Replace("-", "")
                                                End If
                                            Else
                                                If BillAmt.Contains("=") Then

                                                    Dim strarray() As String
                                                    strarray = BillAmt.Split("=")

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = BillAmt
                                                End If

                                            End If

                                            '''TRANSACTION TYPE CODE'''
                                            Dim TrnType As String = Nothing

                                            Try
                                                ' SelectSingleNode returns the first match, so only
                                                ' the first BANKALLOCATIONS.LIST under the entry
                                                ' supplies the transaction type.
                                                TrnType = outerObjNode4.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(10).Value = TrnType

                                        End If

                                        ' Counting continues from the LEDGERENTRIES.LIST count, so
                                        ' the inventory list below sees the total of both lists.
                                        lcount = lcount + 1

                                    Next
                                Catch ex As Exception

                                End Try

                                '''END GST NODE'''


                                Try

                                    Dim objXmlNodeList2 As XmlNodeList
                                    ' Inventory vouchers carry their ledger postings in the
                                    ' accounting allocations under each inventory entry.
                                    objXmlNodeList2 = objXmlNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                    ' This is the third list sharing lcount. Its first entry fills
                                    ' the voucher's first row only when both earlier lists were
                                    ' empty, and its rows get no transaction type.
                                    For Each objXmlNode2 As XmlNode In objXmlNodeList2

                                        If lcount = 0 Then
                                            Dim Ledger_Name As String = ""
                                            Dim Amt As String = ""

                                            Try
                                                Ledger_Name = objXmlNode2.SelectSingleNode("LEDGERNAME").InnerText
                                                Amt = objXmlNode2.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledger_Name

                                            If Amt.Contains("-") Then
                                                If Amt.Contains("=") Then

                                                    Dim strarray() As String
                                                    strarray = Amt.Split("=")

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                                End If
                                            Else
                                                If Amt.Contains("=") Then

                                                    Dim strarray() As String
                                                    strarray = Amt.Split("=")

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = Amt
                                                End If

                                            End If
                                        Else
                                            Try
                                                DGV_Display_BT.Refresh()
                                                DGV_Display_BT.ColumnCount = 11
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display_BT.Rows.Add()
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = RowPopulateDate
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = Vt_Type
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = Vt_No
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = Pty_Name

                                            Dim BillName As String = ""
                                            Dim BillAmt As String = ""

                                            Try
                                                BillName = objXmlNode2.SelectSingleNode("LEDGERNAME").InnerText
                                                BillAmt = objXmlNode2.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try

                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = BillName

                                            If BillAmt.Contains("-") Then
                                                If BillAmt.Contains("=") Then

                                                    Dim strarray() As String
                                                    strarray = BillAmt.Split("=")

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = strarray(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = BillAmt.Replace("-", "")
                                                End If
                                            Else
                                                If BillAmt.Contains("=") Then

                                                    Dim strarray() As String
                                                    strarray = BillAmt.Split("=")

                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = strarray(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = BillAmt
                                                End If

                                            End If

                                        End If

                                        lcount = lcount + 1

                                    Next

                                Catch ex As Exception

                                End Try

                            End If

                            '''''''''''BANK NODE END'''''''
                        Next
                    Catch ex As Exception

                    End Try

                    ''''''''''''''''''''''''''''''''''''''''''''
                    ''''''''END XML READER CODE''''''''''''''''''
                    '''''''''''''''''''''''''''''''''''''''''''''

                    ''''''''''BALANCING AMOUNT START'''''''''''''
                    If Chk_Parent_BT.Checked = True Or Chk_PrimaryGrp_BT.Checked = True Then
                        ' The lookup runs once per ledger, and only when parent or primary group
                        ' is wanted.
                        Try
                            ' conn starts as an empty connection and is replaced below with one
                            ' whose DSN matches the process bitness.
                            Dim conn As New OdbcConnection
                            Dim dTable As New DataTable
                            Try
                                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so
                                ' the DSN follows the bitness of the Excel process. Any failure
                                ' here, such as a missing DSN, leaves columns 8 and 9 empty
                                ' without a message.
                                If IntPtr.Size = 4 Then
                                    'Try 4 for Excel 32 bit
                                    conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                                ElseIf IntPtr.Size = 8 Then
                                    'Try 8 for Excel 64 bit
                                    conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                                End If
                            Catch ex As Exception
                            End Try

                            ' The query returns name, parent and primary group in that order,
                            ' which is the order dr1(0), dr1(1) and dr1(2) rely on below.
                            Dim Query As String = ""
                            Query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                            Try
                                ' Finally closes the connection even when Open or Fill throws. The
                                ' exception then reaches the outer empty Catch, and columns 8 and
                                ' 9 stay empty for this ledger.
                                conn.Open()

                                Dim da As New OdbcDataAdapter(Query, conn)
                                da.Fill(dTable)
                            Finally
                                conn.Close()
                            End Try

                            ' Each ledger's parent and primary group are copied to every grid row
                            ' whose column 1 matches its name, ignoring case. Pay-head rows are
                            ' filled only where a ledger has the same name.
                            For Each dr1 As DataRow In dTable.Rows

                                ' Every ledger is compared with every grid row, so 500 ledgers and
                                ' 2,000 rows give 1,000,000 comparisons. A row matched by more
                                ' than one ledger name keeps the values of the last match.
                                For j As Integer = 0 To DGV_Display_BT.RowCount - 1
                                    If LCase(dr1(0)) = LCase(DGV_Display_BT.Rows(j).Cells(1).Value) Then
                                        DGV_Display_BT.Rows(j).Cells(8).Value = dr1(1)
                                        DGV_Display_BT.Rows(j).Cells(9).Value = dr1(2)
                                    End If
                                Next

                            Next

                        Catch ex As Exception

                        End Try

                    End If

                    '''XCNC STARTS''''
                    Try
                        ' Each amount cell is reduced to digits and '.' only, for example
                        ' "1,234.50 Dr" becomes "1234.50". Commas, currency signs, spaces and
                        ' minus signs all go, so the column alone now carries debit or credit.
                        ' Numbers stored by CDec come back as text.
                        For ek As Integer = 0 To DGV_Display_BT.Rows.Count - 1
                            ' Only cells with a value are cleaned. A cell with no value is left
                            ' untouched and pastes as an empty cell.
                            If DGV_Display_BT.Rows(ek).Cells(4).Value IsNot Nothing Then
                                Dim onlyNumbers As String
                                ' ToString also turns the Decimal sums written by the payroll
                                ' merge back into text before the filter runs.
                                DGV_Display_BT.Rows(ek).Cells(4).Value = DGV_Display_BT.Rows(ek).Cells(4).Value.ToString.Replace("-", "") 'Assigning string with Text & Numeric values
                                onlyNumbers = DGV_Display_BT.Rows(ek).Cells(4).Value ' re-initializing variable with string value
                                ' Visual Basic treats Nothing as "" in string comparison, so an
                                ' empty string skips the filter and is written back as "".
                                If onlyNumbers <> Nothing Then
                                    ' For Each walks the string as it was when the loop began.
                                    ' Replace removes every occurrence of a character at once, so
                                    ' later repeats of that character are harmless.
                                    For Each l As Char In onlyNumbers
                                        Select Case l
                                            ' The two Case lines together let '.' and all ten
                                            ' digits through. Any other character is removed.
                                            Case "."c, "0"c, "1"c, "2"c, "3"c
                                                Continue For
                                            Case "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                                Continue For
                                            Case Else
                                                onlyNumbers = onlyNumbers.Replace(l, String.Empty)
                                        End Select
                                    Next l
                                End If
                                ' The cleaned text is written back even when nothing was removed,
                                ' so column 4 always ends up as text.
                                DGV_Display_BT.Rows(ek).Cells(4).Value = onlyNumbers
                            End If

                            ' Column 5 gets no separate '-' removal. The filter below drops '-'
                            ' like any other character that is not a digit or '.'.
                            If DGV_Display_BT.Rows(ek).Cells(5).Value IsNot Nothing Then
                                ' Assigning the cell value to a String turns a Decimal sum into
                                ' text in the current culture's format.
                                Dim onlyNumbers As String = DGV_Display_BT.Rows(ek).Cells(5).Value
                                If onlyNumbers <> Nothing Then
                                    For Each l As Char In onlyNumbers
                                        Select Case l
                                            Case "."c, "0"c, "1"c, "2"c, "3"c
                                                Continue For
                                            Case "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                                Continue For
                                            Case Else
                                                onlyNumbers = onlyNumbers.Replace(l, String.Empty)
                                        End Select
                                    Next l
                                End If
                                DGV_Display_BT.Rows(ek).Cells(5).Value = onlyNumbers
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                    '''XCNC ENDS''''

                    DGV_Display_BT.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ' The alignment applies to the form's grid only. The sheet gets its own
                    ' alignment after pasting.
                    DGV_Display_BT.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                    ' GFName is a form-level value. The activity-log fields below read it, and it
                    ' is passed to ListOfSheetNames when the sheet is named.
                    GFName = "BankTrans"
                    '''''''''''''''''''''''

                    Try
                        ' GetCompanyName runs in its own Try, so a failure there stops neither the
                        ' log entry nor the sheet.
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    '''''''''''''''''''''''''''
                    '''''''SHORT CODE CODE
                    ''''''''''''

                    ALgReActualFuncName = GFName
                    ' The activity-log fields are copied from the current globals and from the
                    ' active workbook and sheet, and TCAAT_AddTo_Table(1) then records them. This
                    ' happens once for every ledger that got a reply, whether or not it produced
                    ' rows, and once more after all ledgers.
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ' Each workbook property is read in its own Try. When no workbook is
                        ' active, the failing read leaves its field unchanged and the other reads
                        ' are still tried.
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
                    ' ALgReintFld gets a fixed label here. The chosen options are logged only by
                    ' the entry made after the loop.
                    ALgReintFld = "Bank Transactions"

                    '''End ACTIVITY LOG ****SHORT CODE'''
                    TCAAT_AddTo_Table(1)


                    ' A ledger with no rows gets no sheet, and the loop moves on to the next
                    ' ledger.
                    If DGV_Display_BT.RowCount = 0 Then
                        EndProgressBar()
                    Else

                        ' The new sheet is added before the active sheet and becomes active. All
                        ' following steps refer to ActiveSheet, so every Select below changes what
                        ' they act on.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                        ''''''''''''''MAKING A NEW SHEET OF SHEET BY LEDGER WISE''''''''''''''''''''''''
                        Dim y As String = GFName
                        ' Any failure while naming the sheet leaves it with whatever name it
                        ' already had. The paste and formatting below still go to the active
                        ' sheet.
                        Try

                            ''''''''''''''''''''''''''''''MAking Sheet Name'''''''''''''''''''''''''
                            SheetFileName = ListOfSheetNames(y)

                            Try
                                ' The sheet name is the ledger name with "&amp;" restored, '/'
                                ' turned into '_' and spaces removed, then cut to 31 characters,
                                ' Excel's sheet-name limit. For example "Petty Cash A/c" becomes
                                ' "PettyCashA_c". For names shorter than 31 characters, Substring
                                ' throws and the name is kept whole.
                                SheetFileName = Ledger.Replace("&amp;", "&")
                                SheetFileName = SheetFileName.Replace("/", "_")
                                SheetFileName = SheetFileName.Replace(" ", "")
                                Try
                                    SheetFileName = SheetFileName.Substring(0, 31)
                                Catch ex As Exception
                                    SheetFileName = SheetFileName
                                End Try

                                ' Excel rejects a name already used by another sheet, or one
                                ' containing characters such as ':', '?', '*', '[' or ']'. The
                                ' rename then throws, and the Catch builds a shorter name with a
                                ' suffix.
                                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                                ' The name is read back from Excel so that later lookups through
                                ' Sheets(SheetFileName) use the name the sheet actually has.
                                SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            Catch ex As Exception
                                ' The fallback keeps at most 20 characters of the cleaned name and
                                ' appends "_" and Now.Millisecond (0 to 999), for example
                                ' "PettyCashA_c_417". That leaves the name under the 31-character
                                ' limit.
                                SheetFileName = Ledger.Replace("&amp;", "&")
                                SheetFileName = SheetFileName.Replace("/", "_")
                                SheetFileName = SheetFileName.Replace(" ", "")
                                Try
                                    SheetFileName = SheetFileName.Substring(0, 20)
                                Catch
                                    SheetFileName = SheetFileName
                                End Try
                                SheetFileName = SheetFileName & "_" & Now.Millisecond
                                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                                SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            End Try

                        Catch ex As Exception

                        End Try

                        '''''''''''''''''''''''''''''''''sheet name making end''''''''''''''''''''''''''''''

                        'Add Filter and Format Columns - - - - - -
                        Try
                            ' Delimiters runs before the paste in its own Try, so a failure there
                            ' does not stop the paste.
                            Delimiters()
                        Catch ex As Exception

                        End Try

                        ' Row 1 receives the grid's header texts in grid column order, one per
                        ' column. The header names matched for deletion further down come from
                        ' here.
                        For j As Integer = 0 To DGV_Display_BT.Columns.Count - 1
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_Display_BT.Columns(j).HeaderText.ToString
                        Next

                        ' The sheet is held as Object, so the calls in the With block are resolved
                        ' at run time.
                        Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                        Dim misValue As Object = System.Reflection.Missing.Value
                        With xlWorkSheet
                            'Header Bold - - -
                            .Range("A1", misValue).EntireRow.Font.Bold = True


                            '-------------------------
                            DGV_Display_BT.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                            ' The copy mode set just above leaves out the headers. Selecting all
                            ' cells then makes GetClipboardContent return only the data rows, as
                            ' tab-separated text with one line per grid row.
                            DGV_Display_BT.SelectAll()
                            Dim sTempTable_Data As String = TryCast(DGV_Display_BT.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                            ' The system clipboard is overwritten with that text and cleared after
                            ' the paste, so anything the user had copied before the export is
                            ' gone.
                            Clipboard.SetText(sTempTable_Data, TextDataFormat.UnicodeText)
                            ' The target range matches the grid's size, from A2 to the column
                            ' named by ConvertToLetter(ColumnCount) on row RowCount + 1. For
                            ' example, 11 columns and 40 rows end on row 41.
                            .Range("A2:" & ConvertToLetter(DGV_Display_BT.ColumnCount) & DGV_Display_BT.RowCount + 1, misValue).Select()
                            ' Worksheet.Paste puts the clipboard text into the selected range,
                            ' splitting it into cells at the tabs and line breaks.
                            .Paste()
                            Clipboard.Clear()
                        End With
                        ' releaseObject1 is given the sheet reference once the paste is done.
                        releaseObject1(xlWorkSheet)

                        '------------freezepanes------------
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                        ' Row 2 was selected just above, so freezing the panes here keeps row 1
                        ' visible while scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        ' Only the header row is centred. The data keeps the left alignment set
                        ' above.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                        ''''Making Header Row Bold'''
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        ' Fitting again after the header is bolded lets the widths account for the
                        ' bold header text.
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                        ' Column widths are capped at 80, and capped columns wrap their text
                        ' instead.
                        For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                            ' The loop walks from column 1 up to the used range's column count,
                            ' which covers the data because the paste started in column A.
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                            ' ColumnWidth is measured in character widths. A column wider than 80
                            ' is cut back to 80 and its text wraps.
                            If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                                Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                            End If
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                        Next

                        Try

                            ' At this point, before any optional columns are removed, A is the
                            ' date, D the voucher number, and E and F the debit and credit.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            ' Cells called on Application refers to the active sheet, so Cells(1,
                            ' 4), Cells(1, 5) and Cells(1, 6) select columns D, E and F of the new
                            ' ledger sheet.
                            Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            '''''''''Not neccasary:
                            Globals.ThisAddIn.Application.Cells(1, 1).select()
                            '''''''
                        Catch ex As Exception
                            ''do nothing
                        End Try

                        ' FreezeHeaderRow runs after the freeze above, on the same active sheet.
                        FreezeHeaderRow()

                        Try
                            ' Columns E and F are the debit and credit columns at this point, so
                            ' both get the Comma number style.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Catch ex As Exception

                        End Try

                        Try
                            ' The whole sheet is selected, and screen updating is switched off
                            ' again before the deletions.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            ' Columns are scanned from 15 down to 1, so deleting one never shifts
                            ' a column still to be checked. Deleting column 9 moves column 10 into
                            ' 9, but 10 has already been checked. Fifteen covers the 11 grid
                            ' columns with room to spare.
                            For chk As Integer = 15 To 1 Step -1
                                If Chk_PrimaryGrp_BT.Checked = False Then
                                    ' Header texts must match exactly, so a header renamed in the
                                    ' grid would no longer be removed when its option is unticked.
                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, chk).Value = "PrimaryGroup" Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Columns(chk).Select()
                                        Globals.ThisAddIn.Application.Selection.Delete()
                                    End If
                                End If

                                If Chk_Parent_BT.Checked = False Then
                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, chk).Value = "Parent" Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Columns(chk).Select()
                                        Globals.ThisAddIn.Application.Selection.Delete()
                                    End If
                                End If

                                If Chk_Narration_BT.Checked = False Then
                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, chk).Value = "Narration" Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Columns(chk).Select()
                                        Globals.ThisAddIn.Application.Selection.Delete()
                                    End If
                                End If

                                If Chk_PartyName_BT.Checked = False Then
                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, chk).Value = "PartyLedgerName" Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Columns(chk).Select()
                                        Globals.ThisAddIn.Application.Selection.Delete()
                                    End If
                                End If

                                If Chk_TransType_BT.Checked = False Then
                                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, chk).Value = "Trans_Type" Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Columns(chk).Select()
                                        Globals.ThisAddIn.Application.Selection.Delete()
                                    End If
                                End If

                            Next

                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                        '''TRIALBALANCE CODE FOR BANK TRANSACTIONS STARTS''''

                        Try

                            ' The parse-fallback file is removed for each ledger that got a sheet.
                            ' A ledger with no rows leaves the file in place.
                            If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                                System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                            End If

                        Catch ex As Exception

                        End Try

                        Try

                        Catch ex As Exception

                        End Try

                        ' Balance rows are added only when this option is ticked. They are queried
                        ' for this one ledger and appended to its sheet.
                        If Chk_OBCB_BT.Checked = True Then

                            ' Despite its name, ColNo1 is a row number: the first row below the
                            ' pasted data. A header and 40 data rows give 42.
                            Dim ColNo1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                            ''''FETCH LEDGER OPENING AND CLOSING BALANCE'''

                            Dim VrcDateFrom3 As String = Nothing
                            Dim VrcDateTo3 As String = Nothing

                            VrcDateFrom3 = Trim(Txt_StartingPeriod_BT.Text)
                            VrcDateTo3 = Trim(Txt_EndingPeriod_BT.Text)

                            Dim xstartDate As String = Nothing
                            Dim xEndDate As String = Nothing

                            ' This is the select list for the opening row. It holds the
                            ' start-period text as a literal named Date, the ledger name, the
                            ' constant OB, a blank voucher number, the opening balance, and blank
                            ' Debit and Credit. Later steps count on these seven columns, with the
                            ' balance in column 5.
                            xstartDate = "'" & Txt_StartingPeriod_BT.Text & "'" & " as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], " & _
                                "$OpeningBalance,' ' as Debit,' ' as Credit"

                            ' The closing row has the same seven columns, with the end-period
                            ' text, the constant CB and $_ClosingBalance in place of the opening
                            ' balance.
                            xEndDate = "'" & Txt_EndingPeriod_BT.Text & "'" & " as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], " & _
                                "$_ClosingBalance,' ' as Debit, ' ' as Credit"

                            Try

                                ' Both ADO objects are late-bound through Object, so every call on
                                ' them is resolved at run time.
                                Dim adoCon As Object = Nothing
                                Dim adoRS As Object = Nothing

                                Try
                                    ' ADO is bound late through CreateObject, and the DSN again
                                    ' follows the process bitness. If no connection opens, the run
                                    ' ends with a message and screen updating is turned back on.
                                    If IntPtr.Size = 4 Then

                                        adoCon = CreateObject("ADODB.Connection")
                                        adoCon.Open("DSN=TallyODBC_9000;")

                                    ElseIf IntPtr.Size = 8 Then

                                        adoCon = CreateObject("ADODB.Connection")
                                        adoCon.Open("DSN=TallyODBC64_9000;")
                                    End If
                                Catch ex As Exception
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                ' rRow is reused below as the loop counter that writes dates and
                                ' amounts.
                                Dim rRow As Integer = 1

                                Try
                                    adoRS = CreateObject("ADODB.Recordset")
                                    ' 3 is a client-side cursor. The Open arguments 1 and 3 are a
                                    ' keyset cursor and optimistic locking.
                                    adoRS.CursorLocation = 3
                                    Try
                                        ' When neither radio button is ticked, no opening query is
                                        ' opened on adoRS before the query table below uses it.
                                        If Rb_OBCBAll_BT.Checked = True Then
                                            ' Apostrophes in the ledger name are doubled for the
                                            ' SQL string literal. The second option returns the
                                            ' opening row only when the opening balance is above
                                            ' zero.
                                            adoRS.Open("Select " & xstartDate & " from  Ledger Where $Name = '" & Ledger.Replace("&amp;", "&").Replace("'", "''") & "'", adoCon, 1, 3)
                                        ElseIf Rb_OBCBGrZero_BT.Checked = True Then
                                            ' With this option, a ledger whose opening balance is
                                            ' zero or negative returns no opening row. The closing
                                            ' query further down has no such filter.
                                            adoRS.Open("Select " & xstartDate & " from  Ledger Where $Name = '" & Ledger.Replace("&amp;", "&").Replace("'", "''") & "' And $OpeningBalance > 0", adoCon, 1, 3)

                                        End If

                                    Catch ex As Exception

                                    End Try


                                    Try
                                        HttpReplace()
                                    Catch ex As Exception

                                    End Try

                                Catch ex As Exception
                                    ' This Catch, like the other connection Catches in this step,
                                    ' ends the run with Exit Sub, so later ledgers get no sheet.
                                    EndProgressBar()
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                Try
                                    HttpReplace()
                                Catch ex As Exception

                                End Try

                                ''''Establish Connection and add JV to workbook end'''

                                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                                ' Sheets.Add inserts the new sheet before the active one and
                                ' activates it. From here on the active sheet is the temporary
                                ' balance sheet, not the ledger sheet.
                                Try
                                    ' When a TrailBalance sheet already exists, the rename throws.
                                    ' The Catch appends '_' and the current second, for example
                                    ' "TrailBalance_37", and TblName takes the actual name so the
                                    ' delete at the end finds the right sheet.
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                                    TblName = "TrailBalance"

                                Catch ex As Exception
                                    Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance" & "_" & Now.Second
                                    TblName = Globals.ThisAddIn.Application.ActiveSheet.Name

                                End Try

                                Try
                                    Delimiters()
                                Catch ex As Exception

                                End Try

                                ' The query table writes the field names in row 1 and the opening
                                ' row beneath them.
                                With CType(Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRS, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Excel.QueryTable)
                                    ' Refresh writes the recordset onto the temporary sheet,
                                    ' starting at A1.
                                    .Refresh()
                                End With

                                '''''Start Code to Add Closing Balance'''''

                                Try
                                    ''''''Cpoy OB in Bank Transaction''''''

                                    ''''''Code to add another ledger'''''

                                    adoRS = CreateObject("ADODB.Recordset")
                                    ' A second recordset replaces adoRS on the same open
                                    ' connection, this time for the closing row.
                                    adoRS.CursorLocation = 3
                                    adoRS.Open("Select " & xEndDate & " from  Ledger Where $Name ='" & Ledger.Replace("&amp;", "&").Replace("'", "''") & "'", adoCon, 1, 3)
                                    Try
                                        HttpReplace()
                                    Catch ex As Exception

                                    End Try


                                Catch ex As Exception
                                    EndProgressBar()
                                    adoCon.Close()
                                    Globals.ThisAddIn.Application.ScreenUpdating = True
                                    MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End Try

                                ' Despite its name, StartColumn is a row number: the first empty
                                ' row under the opening block. A header and one opening row give
                                ' 3.
                                Dim StartColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                                ' The second query table writes its own header row at StartColumn
                                ' and the closing row beneath it. That extra header row is deleted
                                ' below.
                                With CType(Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRS, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & StartColumn & "")), Excel.QueryTable)
                                    cDs = New DataSet
                                    .Refresh()
                                End With

                                ' The connection is closed once both query tables have been
                                ' refreshed.
                                adoCon.Close()
                                adoCon = Nothing

                                Try
                                    ' StartDate1 and EndDate1 are form-level values converted with
                                    ' CDate. A value CDate cannot convert throws into the Catch at
                                    ' the end of this block, which skips the whole copy into the
                                    ' ledger sheet.
                                    Dim FromDate As Date = CDate(StartDate1)
                                    Dim ToDate As Date = CDate(EndDate1)

                                    Globals.ThisAddIn.Application.DisplayAlerts = False
                                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                                    ' The selection runs from A1 to the last filled cell on its
                                    ' right, which is the header row of the temporary sheet.
                                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                                    ' The header cells in row 1 have any '$' removed from the
                                    ' returned field names.
                                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                                    ' Rows on Application refers to the active sheet, which is
                                    ' still the temporary one. Deleting the second header row
                                    ' shifts the closing rows up by one.
                                    Globals.ThisAddIn.Application.Rows(StartColumn & ":" & StartColumn & "").select()
                                    Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Excel.XlDirection.xlUp)

                                    ''''SET OB AND CB DATES AND DEBIT CREDIT'''
                                    Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count

                                    ' Rows above StartColumn are the opening rows and get the
                                    ' start date. From StartColumn down are the closing rows,
                                    ' which get the end date once the second header row has been
                                    ' deleted.
                                    For rRow = 2 To LastRow
                                        ' With StartColumn 3 and LastRow 3, row 2 gets FromDate
                                        ' and row 3 gets ToDate.
                                        If rRow < StartColumn Then
                                            Globals.ThisAddIn.Application.Cells(rRow, 1).value = FromDate
                                        Else
                                            Globals.ThisAddIn.Application.Cells(rRow, 1).value = ToDate
                                        End If

                                        Try
                                            ' Column 5 holds the balance from the query. A
                                            ' positive value goes to Credit (column 7) with Debit
                                            ' 0. Zero or a negative value goes to Debit (column 6)
                                            ' as its absolute value with Credit 0. For example
                                            ' -25000 gives Debit 25000 and Credit 0. This matches
                                            ' the ledger sheet, where amounts with a minus sign
                                            ' sit in the debit column.
                                            If Globals.ThisAddIn.Application.Cells(rRow, 5).value > 0 Then
                                                Globals.ThisAddIn.Application.Cells(rRow, 7).value = Globals.ThisAddIn.Application.Cells(rRow, 5).value
                                                Globals.ThisAddIn.Application.Cells(rRow, 6).value = 0
                                            Else
                                                Globals.ThisAddIn.Application.Cells(rRow, 7).value = 0
                                                Globals.ThisAddIn.Application.Cells(rRow, 6).value = Math.Abs(Globals.ThisAddIn.Application.Cells(rRow, 5).value)
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next

                                    ' Dropping the balance column leaves Date, Ledger Name,
                                    ' VrcType, VrcNo, Debit and Credit. These line up with columns
                                    ' A to F of the ledger sheet, so the copied rows fall under
                                    ' the right headers.
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()

                                    ' The temporary sheet is formatted like the ledger sheet
                                    ' before its rows are copied.
                                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                                    ''''SORT OB AND CB ROWS'''
                                    Dim UsedAddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                                    ' Replacing "$A$1" with "$A$2" turns, for example, "$A$1:$F$3"
                                    ' into "$A$2:$F$3", so the sort and the copy leave the header
                                    ' row out. This relies on the used range starting at A1.
                                    UsedAddress = UsedAddress.Replace("$A$1", "$A$2")
                                    Globals.ThisAddIn.Application.ActiveSheet.range(UsedAddress).select()
                                    With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                        .SortFields.Clear()
                                        ' The sort key is the second column of the selection, the
                                        ' ledger name, in ascending order.
                                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                        .SetRange(Globals.ThisAddIn.Application.Selection)
                                        .Apply()
                                    End With

                                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                                    Globals.ThisAddIn.Application.ActiveSheet.range(UsedAddress).select()
                                    ' The sorted data rows, without the header, are copied for the
                                    ' ledger sheet.
                                    Globals.ThisAddIn.Application.Selection.Copy()

                                    ''''PASTE OB AND CB IN LEDGER SHEET'''
                                    Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                                    ' The paste starts at ColNo1, the first row under the
                                    ' vouchers, so the opening and closing rows are appended below
                                    ' the data.
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & ColNo1 & "").Select()
                                    Globals.ThisAddIn.Application.ActiveSheet.Paste()

                                    UsedAddress = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                                    ' The same header-excluding address is built for the ledger
                                    ' sheet, which is then sorted by its column B.
                                    UsedAddress = UsedAddress.Replace("$A$1", "$A$2")
                                    Globals.ThisAddIn.Application.ActiveSheet.range(UsedAddress).select()
                                    With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                        .SortFields.Clear()
                                        .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                        .SetRange(Globals.ThisAddIn.Application.Selection)
                                        .Apply()
                                    End With

                                    Dim UsedRangeAddr As String = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                                    UsedRangeAddr = UsedRangeAddr.Replace("$", "")
                                    Dim UsedRangeParts As String() = UsedRangeAddr.Split(":")

                                    ' The ledger sheet is sorted by date in column A, then by
                                    ' voucher number in column D, with row 1 treated as the
                                    ' header.
                                    Try
                                        ' The sheet is looked up by SheetFileName, which was read
                                        ' back from Excel when the sheet was named.
                                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
                                        ' Range on Application refers to the active sheet, which
                                        ' is the ledger sheet at this point, so the keys are its
                                        ' columns A and D.
                                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                                            ' The range covers the whole sheet, and Header set to
                                            ' xlYes keeps row 1 in place.
                                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                                            .Header = Excel.XlYesNoGuess.xlYes
                                            .MatchCase = False
                                            .Orientation = Excel.Constants.xlBoth
                                            .SortMethod = Excel.XlSortMethod.xlPinYin
                                            .Apply()
                                        End With
                                    Catch ex As Exception

                                    End Try

                                    ' The format of A2 is copied down column A, so the pasted
                                    ' balance dates display like the voucher dates.
                                    Try
                                        Globals.ThisAddIn.Application.Range("A2").Select()
                                        Globals.ThisAddIn.Application.Selection.Copy()
                                        Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                                        Globals.ThisAddIn.Application.CutCopyMode = False
                                        Globals.ThisAddIn.Application.Range("A2").Select()
                                    Catch ex As Exception

                                    End Try

                                    ' Alerts are off, so deleting the temporary sheet does not
                                    ' prompt for confirmation.
                                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()
                                    ' Once the temporary sheet is gone, the ledger sheet is
                                    ' selected again so the formatting below applies to it.
                                    Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                                    Try
                                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                                        ' Columns A, D, E and F are right-aligned again, because
                                        ' the pasted balance rows came from a sheet that was
                                        ' aligned left.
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
                                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                                        ' The Comma style is reapplied to E and F so the pasted
                                        ' debit and credit cells match the rest of the column.
                                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                                    Catch ex As Exception

                                    End Try

                                    ''''MOVE CB ROW TO THE END'''
                                    Dim UsedRows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                                    ' Find looks in column C for a cell that is exactly "CB",
                                    ' ignoring case. When nothing matches, Find returns Nothing,
                                    ' the Select call throws, and the empty Catch leaves the rows
                                    ' as they are.
                                    Try
                                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                                        Globals.ThisAddIn.Application.Selection.Find(What:="CB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                                        ' The found cell's address, such as "$C$45", is passed
                                        ' through REMOVENUMERICAadhar, and the result is used as
                                        ' the row number below.
                                        Dim CBRow As String = Globals.ThisAddIn.Application.Selection.Address
                                        CBRow = REMOVENUMERICAadhar(CBRow)
                                        ' A CB row that is already the last used row stays where
                                        ' it is. Otherwise it is cut and inserted under the last
                                        ' used row.
                                        If UsedRows = CInt(CBRow) Then
                                        Else
                                            Globals.ThisAddIn.Application.ActiveSheet.Rows(CBRow & ":" & CBRow & "").Select()
                                            ' Inserting while a cut row is on the clipboard moves
                                            ' that row to the insert position and closes the gap
                                            ' it left, so the row count does not change.
                                            Globals.ThisAddIn.Application.Selection.Cut()
                                            Globals.ThisAddIn.Application.ActiveSheet.Rows((UsedRows + 1) & ":" & (UsedRows + 1) & "").Select()
                                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown)
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    ''''MOVE OB ROW TO THE TOP'''
                                    Try
                                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
                                        ' The same search for "OB" is used to put the opening row
                                        ' at row 2, directly under the header.
                                        Globals.ThisAddIn.Application.Selection.Find(What:="OB", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                                        Dim OBRow As String = Globals.ThisAddIn.Application.Selection.Address
                                        OBRow = REMOVENUMERICAadhar(OBRow)
                                        ' When the OB row is already row 2, nothing moves.
                                        ' Otherwise it is cut and inserted at row 2, pushing the
                                        ' rows below it down by one.
                                        If OBRow = 2 Then
                                        Else
                                            Globals.ThisAddIn.Application.ActiveSheet.Rows(OBRow & ":" & OBRow & "").Select()
                                            Globals.ThisAddIn.Application.Selection.Cut()
                                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown)
                                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                                Catch ex As Exception
                                    ' This Catch only ends the progress display. The loop then
                                    ' moves on to the next ledger.
                                    EndProgressBar()
                                End Try

                            Catch ex As Exception
                                ' Here too, a failure in the balance step only ends the progress
                                ' display, and the loop continues.
                                EndProgressBar()
                            End Try

                        End If
                        '''TRIALBALANCE CODE STARTS ENDS''''

                    End If

                Next

                Try
                    ' Both calls run once after all ledgers, inside one Try, so a failure in
                    ' HormoniseColName also skips HormoniseWorksheetName.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Try
                    ' IpAddress holds the reply for the last ledger processed, so this check
                    ' reflects that ledger only.
                    If IpAddress = Nothing Then
                        ' Exit Sub here leaves BankTransactions_Code, so the shared steps after
                        ' the layout branch, including the form's disposal, do not run on this
                        ' path.
                        EndProgressBar()
                        MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.Close()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try

                ' This is the normal end of the separate-sheet branch: both Excel settings turned
                ' off at the start are restored.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' Any exception that escapes the loop lands here. Both settings are restored, and
                ' execution falls through to the shared steps.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

            '''''''seperate sheet''''''
        End If

        ' From here on, the steps run after both the single-sheet and the separate-sheet exports.
        Delete_DupHeader()

        Try
            ' The combined parent, primary group and balance step runs only when all three options
            ' are ticked.
            If Chk_Parent_BT.Checked = True And Chk_PrimaryGrp_BT.Checked = True And Chk_OBCB_BT.Checked = True Then
                Add_ParentPriGrp_OBCB()
            End If
        Catch ex As Exception

        End Try

        ' Del_EmpCol runs outside any Try, so an exception from it leaves BankTransactions_Code
        ' before the filter, log and formatting steps.
        Del_EmpCol()

        ' Add_Filter and the selection of A1 share one Try, so a failure in Add_Filter also skips
        ' the selection.
        Try
            'Adding the Filter in Data - - - - - -
            Add_Filter()

            'place the cursor on cell A1 - - - - - -
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception

        End Try

        ' SingleWorkSheet leaves GFName as "CashBank_Transactions", so it is set back to
        ' "BankTrans" here for the log entry below.
        GFName = "BankTrans"

        Try

            ' EmptyAuditLogVariables is called before any log field below is filled.
            EmptyAuditLogVariables()

            ' TableRng collects the chosen optional columns and TableRngCnd collects the ledger
            ' names. Both start as Nothing.
            Dim TableRng As String
            Dim TableRngCnd As String
            TableRng = Nothing
            TableRngCnd = Nothing

            ' The logged period is the text of the period boxes, not the date pickers used for the
            ' separate-sheet request.
            gReMinVal = Txt_StartingPeriod_BT.Text
            gReMaxVal = Txt_EndingPeriod_BT.Text

            Try
                TableRngCnd = Nothing
                ' Every item was ticked at the start, so this joins the whole ledger list.
                For Each itms In Chk_Grpledger_BT.CheckedItems

                    ' The checked ledgers are joined for the log, for example "Cash,Petty Cash".
                    ' With an empty list the value stays Nothing, and TrimEnd throws into the
                    ' Catch.
                    TableRngCnd = TableRngCnd & (itms.ToString) & ","
                Next
                TableRngCnd = TableRngCnd.TrimEnd(",")
            Catch ex As Exception

            End Try

            ' Each ticked option appends its label and a comma. For example, Narration and Parent
            ' give "BankBook_Narration,Parent," before the trailing comma is trimmed.
            If Chk_Narration_BT.Checked Then
                TableRng = TableRng & "BankBook_" & "Narration" & ","
            End If

            If Chk_PartyName_BT.Checked Then
                TableRng = TableRng & "BankBook_" & "PartyLedgerName" & ","
            End If

            If Chk_Parent_BT.Checked Then
                TableRng = TableRng & "Parent" & ","
            End If

            If Chk_PrimaryGrp_BT.Checked Then
                TableRng = TableRng & "PrimaryGroup" & ","
            End If

            If Chk_TransType_BT.Checked = True Then
                TableRng = TableRng & "TransType" & ","
            End If

            If Chk_OldOBCB_BT.Checked Then
            End If

            ' TrimEnd runs only when at least one option added text. With none, TableRng stays
            ' Nothing.
            If TableRng IsNot Nothing Then TableRng = TableRng.TrimEnd(",")

            ' Unlike the call inside the loop, this GetCompanyName has no Try of its own, so a
            ' failure skips the rest of the log entry.
            GetCompanyName()
            GFName = "BankTrans"

            '''''''''''''''''''''''''''

            '''''''SHORT CODE CODE
            '''''''''''''
            ALgReFirstFld = gReFirstFld
            ' gReintFld takes the list of chosen columns, while ALgReintFld gets a fixed label
            ' further down.
            gReintFld = TableRng
            ' The ledger list and the period go into the log's condition and range fields.
            ALgReCondtoDisp = TableRngCnd
            ALgReMinVal = gReMinVal
            ALgReMaxVal = gReMaxVal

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
            ALgReintFld = "Bank Transactions"

            '''End ACTIVITY LOG ****SHORT CODE
            TCAAT_AddTo_Table(1)

        Catch ex As Exception

        End Try

#Region "Formatting"

        Try
            ' The progress display is restarted for the formatting steps and shares a Try with the
            ' columnar step.
            STartProgressBar()

            ' Code4Columnar runs only when its option is ticked.
            If Chk_Columnar1.Checked = True Then
                Code4Columnar()
            End If
        Catch ex As Exception

        End Try

        ' The trend-line steps run on whatever sheet is active after the export and the shared
        ' steps.
        If Chk_Bank_TL.Checked = True Then
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The workbook is saved before the trend-line steps. Alerts are off so that Save
                ' raises no prompt.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Dim TroRegName As String = Nothing
                ' The active sheet's name is kept so the sort below can address that sheet by
                ' name.
                TroRegName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Dim lRowWS As Integer = 0
                ' Used rows are counted from the top, so lRowWS is the last data row when the used
                ' range starts in row 1.
                lRowWS = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim WsRange As String = ""
                WsRange = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                ' Splitting an address such as "$A$1:$H$120" on ':' gives "$A$1" and "$H$120", and
                ' index 1 is the bottom-right cell. A single-cell used range has no ':', so
                ' reading index 1 throws and the outer Catch skips every trend-line step.
                Dim WsRangeCol As String() = WsRange.Split(":")
                Dim WsLastCol As String = ""
                WsLastCol = WsRangeCol(1)
                ' The value from REMOVEALPHA is used as the last column's letters when building
                ' the sort range.
                WsLastCol = REMOVEALPHA(WsLastCol)

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The selection spans from row 2 to the last row, and from column A to the
                    ' last column.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & WsLastCol & lRowWS & "").Select()


                    '''ADDED NEW ON 03 10 2018'''

                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TroRegName & "").Sort.SortFields.Clear()
                    ' Rows are sorted by column B and then by date in column A, from row 2 to the
                    ' last used row.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TroRegName & "").Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & lRowWS & ""),
                                                                                                         sorton:=Excel.XlSortOn.xlSortOnValues, order:=Excel.XlSortOrder.xlAscending, dataoption:=Excel.XlSortDataOption.xlSortNormal)

                    ' The second key, the date in column A, orders rows that share the same column
                    ' B value.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TroRegName & "").Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & lRowWS & ""),
                                                                                                         sorton:=Excel.XlSortOn.xlSortOnValues, order:=Excel.XlSortOrder.xlAscending, dataoption:=Excel.XlSortDataOption.xlSortNormal)

                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TroRegName & "").Sort
                        ' The range starts at A2, so row 1 is never moved.
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & WsLastCol & lRowWS & ""))
                        ' With xlGuess, Excel decides whether the first row of the range is a
                        ' header to keep in place.
                        .Header = Excel.XlYesNoGuess.xlGuess
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                    ''''ADDED NEW 03 10 2018 END'''

                Catch ex As Exception

                End Try

                Try
                    Try
                        'Delete Party ledger if Unchecked by user - - -

                        If Chk_PartyName_BT.Checked = True Then
                        Else
                            ' This removal runs only when party names are not wanted. The other
                            ' optional columns are not handled here.
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                            With Globals.ThisAddIn.Application.Selection
                                ' The header row is searched for a cell that is exactly
                                ' PartyLedgerName, ignoring case. Without one, Find returns
                                ' Nothing, the Select call throws, and nothing is deleted.
                                .Find(What:="PartyLedgerName", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas _
                                        , LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            End With
                            Dim ColName As String

                            ColName = Globals.ThisAddIn.Application.Selection.Address

                            ' The column letters of the found PartyLedgerName header select the
                            ' column to delete.
                            ColName = REMOVEALPHA(ColName)
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(ColName & ":" & ColName & "").Delete

                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                        End If
                    Catch ex As Exception
                    End Try


                    '''DB TRENDLINE ADD CODE'''

                    DB_TrendLines()

                    ' TrendLine_SheetName takes the name of whatever sheet is active after
                    ' DB_TrendLines has run.
                    TrendLine_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                    ' The statuses are compared with the text "True", so they must hold exactly
                    ' that text.
                    If DB_Trendline_ParentStatus = "True" Or DB_Trendline_PrimaryGroupStatus = "True" Then
                        Add_ParentAndPrimaryGroup()
                    End If

                    '''add code end''''
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try
        End If

        ' The progress display is closed before the form is disposed.
        EndProgressBar()


#End Region

        ' The form is disposed once the export and formatting are done, so it is not reused for
        ' another run.
        Me.Dispose()

    End Sub

#End Region


    ''' <summary>
    ''' Builds one combined sheet for every ticked ledger. All ledgers' vouchers are appended to
    ''' DGV_Display_BT, which is cleared only once, and the grid is then pasted once into a new
    ''' sheet named through ListOfSheetNames. Request, cleanup, payroll and ledger-entry handling
    ''' follow the same rules as the separate-sheet branch. The request dates come from the period
    ''' text boxes, and the optional balance rows are fetched once after the loop.
    ''' </summary>
    Private Sub SingleWorkSheet()
        Try
            StartProgressBar1()
            ' uResponseData holds the current ledger's reply and still holds the last one after
            ' the loop.
            Dim uResponseData As String = Nothing
            RequestXML = Nothing
            ' The grid is cleared once before the loop, so rows from all ledgers accumulate in one
            ' grid.
            DGV_Display_BT.Rows.Clear()

            For Each PItem As Object In Chk_Grpledger_BT.CheckedItems

                Ledger = PItem.ToString
                ' The escaping matches the separate-sheet branch: '&' becomes "&amp;", and quotes
                ' are dropped only from names that contain '&'.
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
                    ' The period is taken from the text boxes as typed and placed between double
                    ' quotes. Its format therefore depends on what the boxes contain, not on the
                    ' date pickers.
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
                "<SVFROMDATE TYPE=""Date"">""" & Txt_StartingPeriod_BT.Text & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Txt_EndingPeriod_BT.Text & """</SVTODATE>" & _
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
                    ' RequestXML already holds this ledger's request when Response_TallyRequest is
                    ' called. Its result is what gets checked and parsed below.
                    uResponseData = Response_TallyRequest()
                    Try
                        ' Every '?' is removed. A Nothing reply makes Replace throw, and the Catch
                        ' keeps it Nothing.
                        uResponseData = uResponseData.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        ' HttpReplace is called here and again after the Try, each call guarded by
                        ' its own empty Catch.
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    ' On a failure while building or sending, the message shows the exception text
                    ' and SingleWorkSheet returns. The caller then continues with its shared
                    ' steps.
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                STartProgressBar()

                ' An empty reply for any ledger ends SingleWorkSheet before a sheet is created,
                ' even when earlier ledgers have already filled the grid.
                If uResponseData = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If
                Try
                    Dim Data1 As String = uResponseData
                    ' The same entities are removed as in the separate-sheet branch, so multi-line
                    ' narrations are joined without a space and embedded quotes vanish.
                    Dim Regex2 As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim replacementString As [String] = Regex2.Replace(Data1, "")
                    uResponseData = replacementString
                Catch ex As Exception
                End Try
                Try
                    Dim Xdoc As New XmlDocument
                    ' With XmlResolver set to Nothing, the document does not fetch external
                    ' resources, such as a DTD, that the reply refers to.
                    Xdoc.XmlResolver = Nothing
                    Try
                        Xdoc.Load(New StringReader(uResponseData))
                    Catch ex As Exception
                        ' On a parse failure, GetNewXMLFile receives the reply and the document is
                        ' loaded from test_Db.XML under pfFolderPath\WINCER\T_CAAT. That file is
                        ' deleted after the sheet is built.
                        GetNewXMLFile(uResponseData)
                        Xdoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' The absolute XPath reads only VOUCHER elements under
                    ' ENVELOPE/BODY/DATA/COLLECTION.
                    Dim xvchtype As XmlNodeList = Xdoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each xvch As XmlNode In xvchtype

                        ' These locals are declared inside the loop, so each voucher starts from
                        ' "" and the "NO" flag. Judged by their use, AmtDR receives the narration
                        ' and AmtCR the display date; neither holds an amount.
                        Dim Date1 As String = ""
                        Dim TransType As String = ""
                        Dim VchNo As String = ""
                        Dim PartyLedName As String = ""
                        Dim AmtDR As String = Nothing
                        Dim AmtCR As String = Nothing
                        Dim Flag As String = "NO"

                        ' As in the separate-sheet branch, the four header fields share one Try,
                        ' so a missing VOUCHERTYPENAME leaves type, number and flag at their
                        ' defaults.
                        Try
                            Date1 = xvch.SelectSingleNode("DATE").InnerText
                            TransType = xvch.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VchNo = xvch.SelectSingleNode("VOUCHERNUMBER").InnerText
                            Flag = xvch.SelectSingleNode("ISOPTIONAL").InnerText
                            ' An optional voucher gets "(Optional)" in front of its number, for
                            ' example "(Optional)12".
                            If LCase(Flag) = LCase("Yes") Then
                                VchNo = "(Optional)" & VchNo
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            ' A missing PARTYNAME leaves the party as "".
                            PartyLedName = xvch.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            AmtDR = xvch.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' The display date is built from the eight-character DATE as the day,
                            ' getMonthName of the month, and the year. If CDate rejects the text,
                            ' the Catch builds the same string.
                            If Not Date1 Is Nothing Or Date1 <> "" Then
                                AmtCR = CStr(CDate(Date1.Substring(6, 2) & "/" & Date1.Substring(4, 2) & "/" & Date1.Substring(0, 4)))
                                AmtCR = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            AmtCR = Date1.Substring(6, 2) & " " & getMonthName(Date1.Substring(4, 2)) & " " & Date1.Substring(0, 4)
                        End Try

                        ' Payroll vouchers are laid out per pay head from the employee entries.
                        ' All other vouchers get one row per ledger entry.
                        If LCase(TransType) = LCase("payroll") Then
                            ' rcout is the grid index of this voucher's first row. The pay-head
                            ' search and the Salary Payable totals start there, so rows of earlier
                            ' vouchers and earlier ledgers are never touched.
                            Dim rcout As Integer = DGV_Display_BT.RowCount
                            ' An exception anywhere in a payroll voucher skips its remaining rows
                            ' and its balancing row. The next voucher is still read.
                            Try
                                Try
                                    DGV_Display_BT.Refresh()
                                    DGV_Display_BT.ColumnCount = 11
                                Catch ex As Exception
                                End Try
                                ' The first row of a payroll voucher carries date, type, number,
                                ' party and narration. Its name and amount come from the first pay
                                ' head.
                                DGV_Display_BT.Rows.Add()
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = AmtCR
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = TransType
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = VchNo
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = PartyLedName
                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(7).Value = AmtDR

                                ' There is one entry per employee. The first employee's pay heads
                                ' lay out the rows that later employees merge into.
                                Dim ALLLedgerEntry As XmlNodeList = xvch.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim Counter As Integer = 0
                                For Each ALD As XmlNode In ALLLedgerEntry
                                    If Counter = 0 Then
                                        ' Ledname and LedAmount are declared per employee, so a
                                        ' failed read inside the pay-head loop keeps the previous
                                        ' pay head's text.
                                        Dim PayhrdAll As XmlNodeList = ALD.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim cnt As Integer = 0
                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        For Each Pad As XmlNode In PayhrdAll
                                            ' Only the first pay head of the first employee fills
                                            ' the voucher's first row.
                                            If cnt = 0 Then
                                                Try
                                                    Ledname = Pad.SelectSingleNode("PAYHEADNAME").InnerText
                                                    LedAmount = Pad.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try


                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                                ' Text containing '-' goes to the debit column 4,
                                                ' anything else to the credit column 5. When the
                                                ' text contains '=', only the second part of the
                                                ' split is kept, with the currency sign removed.
                                                If LedAmount.Contains("-") Then
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        ' Every '-' is removed, so "-1500.00" gives
                                                        ' "1500.00".
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
                                                    End If
                                                End If
                                            Else

                                                Try
                                                    DGV_Display_BT.Refresh()
                                                    DGV_Display_BT.ColumnCount = 11
                                                Catch ex As Exception
                                                End Try
                                                ' Each further pay head of the first employee adds a
                                                ' row with the party but without the narration.
                                                DGV_Display_BT.Rows.Add()
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = AmtCR
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = TransType
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = VchNo
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = PartyLedName
                                                Try
                                                    ' The pay head is read after its row exists, so a
                                                    ' failed read fills this row with the previous pay
                                                    ' head's values.
                                                    Ledname = Pad.SelectSingleNode("PAYHEADNAME").InnerText
                                                    LedAmount = Pad.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try


                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                                If LedAmount.Contains("-") Then
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
                                                    End If
                                                End If
                                            End If
                                            cnt = cnt + 1
                                        Next
                                    Else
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
                                            ' IsLedAvl and LedIndex restart for each pay head, so
                                            ' a match never carries over to the next one.
                                            Dim IsLedAvl As Boolean = False
                                            Dim LedIndex As Integer = 0
                                            ' Only this voucher's rows, from rcout down, are
                                            ' searched, and Exit For keeps the first match.
                                            For i = rcout To DGV_Display_BT.RowCount - 1
                                                If DGV_Display_BT.Rows(i).Cells(1).Value = Ledname Then
                                                    IsLedAvl = True
                                                    LedIndex = i
                                                    Exit For
                                                Else
                                                    IsLedAvl = False
                                                End If
                                            Next
                                            If IsLedAvl = True Then
                                                ' The new amount's sign picks the column, whatever
                                                ' column the matched row used. An existing credit of
                                                ' 500 plus "-200" leaves Credit 500 and Debit 200 on
                                                ' the same row.
                                                If LedAmount.Contains("-") Then
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        ' CDec turns an empty cell into 0, so "-300" added
                                                        ' to an empty debit cell gives 300. Text that CDec
                                                        ' cannot convert throws, and the payroll Try skips
                                                        ' the rest of the voucher.
                                                        DGV_Display_BT.Rows(LedIndex).Cells(4).Value = CDec(DGV_Display_BT.Rows(LedIndex).Cells(4).Value) + CDec(TotalAmount(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_Display_BT.Rows(LedIndex).Cells(4).Value = CDec(DGV_Display_BT.Rows(LedIndex).Cells(4).Value) + CDec(LedAmount.Replace("-", ""))
                                                    End If
                                                Else
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display_BT.Rows(LedIndex).Cells(5).Value = CDec(DGV_Display_BT.Rows(LedIndex).Cells(5).Value) + CDec(TotalAmount(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_Display_BT.Rows(LedIndex).Cells(5).Value = CDec(DGV_Display_BT.Rows(LedIndex).Cells(5).Value) + CDec(LedAmount)
                                                    End If
                                                End If
                                            Else
                                                Try
                                                    DGV_Display_BT.Refresh()
                                                    DGV_Display_BT.ColumnCount = 11
                                                Catch ex As Exception
                                                End Try
                                                ' A pay head with no matching row becomes a new row
                                                ' with date, type, number and name, but no party or
                                                ' narration.
                                                DGV_Display_BT.Rows.Add()
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = AmtCR
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = TransType
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = VchNo
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                                If LedAmount.Contains("-") Then
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If LedAmount.Contains("=") Then
                                                        Dim TotalAmount() As String
                                                        TotalAmount = LedAmount.Split("=")
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
                                                    End If
                                                End If
                                            End If


                                        Next
                                    End If
                                    Counter = Counter + 1
                                Next
                                Dim loopExit As Boolean = False
                                ' The search for an existing Salary Payable row covers this
                                ' voucher only and ignores case.
                                For i As Integer = rcout To DGV_Display_BT.RowCount - 1
                                    If LCase(DGV_Display_BT.Rows(i).Cells(1).Value) = LCase("Salary Payable") Then
                                        loopExit = True
                                        Exit For
                                    End If
                                Next
                                If loopExit = False Then
                                    Try
                                        DGV_Display_BT.Refresh()
                                        DGV_Display_BT.ColumnCount = 11
                                    Catch ex As Exception
                                    End Try
                                    ' The balancing row gets the voucher's date, type and number,
                                    ' but no party or narration.
                                    DGV_Display_BT.Rows.Add()
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = AmtCR
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = TransType
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = VchNo
                                    ' A Decimal initialised with Nothing is 0, so both totals
                                    ' start at zero.
                                    Dim DrTot As Decimal = Nothing
                                    Dim CR As Decimal = Nothing
                                    For i = rcout To DGV_Display_BT.RowCount - 1
                                        ' Each cell goes through CDec, where an empty cell counts
                                        ' as 0. The balancing row just added is included but adds
                                        ' nothing. Debits 10000 and 2000 with credits 1500 give
                                        ' DrTot 12000 and CR 1500.
                                        DrTot = DrTot + CDec(DGV_Display_BT.Rows(i).Cells(4).Value)
                                        CR = CR + CDec(DGV_Display_BT.Rows(i).Cells(5).Value)
                                    Next
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' A credit surplus goes into the debit column: debits 800 and
                                    ' credits 1000 give Debit 200. Otherwise the difference goes
                                    ' into credit, which is 10500 for the totals above.
                                    If DrTot - CR < 0 Then
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = CR - DrTot
                                    Else
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = DrTot - CR
                                    End If
                                    ' A zero difference removes the balancing row, so balanced
                                    ' vouchers get no Salary Payable line.
                                    If DrTot - CR = 0 Then
                                        DGV_Display_BT.Rows.RemoveAt(DGV_Display_BT.RowCount - 1)
                                    End If
                                End If

                            Catch ex As Exception
                            End Try
                        Else
                            Try
                                DGV_Display_BT.Refresh()
                                DGV_Display_BT.ColumnCount = 11
                            Catch ex As Exception
                            End Try
                            ' A non-payroll voucher starts with one row holding the header fields,
                            ' party and narration.
                            DGV_Display_BT.Rows.Add()
                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = AmtCR
                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = TransType
                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = VchNo
                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = PartyLedName
                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(7).Value = AmtDR

                            Dim ALLLedgerEntry As XmlNodeList = xvch.SelectNodes("LEDGERENTRIES.LIST")
                            ' Counter is shared by three lists read in order (LEDGERENTRIES.LIST,
                            ' ALLLEDGERENTRIES.LIST and the inventory accounting allocations) and
                            ' is never reset between them. Only the first entry found across all
                            ' three fills the first row.
                            Dim Counter As Integer = 0
                            For Each ALD As XmlNode In ALLLedgerEntry
                                If Counter = 0 Then
                                    Dim Ledname As String = ""
                                    Dim LedAmount As String = ""
                                    Try
                                        ' Ledname and LedAmount are declared in each branch, so a
                                        ' missing node leaves "" for this row only.
                                        Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try


                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                    If LedAmount.Contains("-") Then
                                        If LedAmount.Contains("=") Then
                                            Dim TotalAmount() As String
                                            TotalAmount = LedAmount.Split("=")
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedAmount.Contains("=") Then
                                            Dim TotalAmount() As String
                                            TotalAmount = LedAmount.Split("=")
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_Display_BT.Refresh()
                                        DGV_Display_BT.ColumnCount = 11
                                    Catch ex As Exception
                                    End Try
                                    ' Each further entry gets its own row, with the party but
                                    ' without the narration.
                                    DGV_Display_BT.Rows.Add()
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = AmtCR
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = TransType
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = VchNo
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = PartyLedName

                                    Dim Ledname As String = ""
                                    Dim LedAmount As String = ""
                                    Try
                                        Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                    If LedAmount.Contains("-") Then
                                        If LedAmount.Contains("=") Then
                                            Dim TotalAmount() As String
                                            TotalAmount = LedAmount.Split("=")
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedAmount.Contains("=") Then
                                            Dim TotalAmount() As String
                                            TotalAmount = LedAmount.Split("=")
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
                                        End If
                                    End If
                                End If
                                Counter = Counter + 1
                            Next
                            Try
                                ' Entries of this list also write their transaction type into
                                ' column 10.
                                Dim ALLLedgerEntry1 As XmlNodeList = xvch.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each ALD As XmlNode In ALLLedgerEntry1
                                    ' This branch runs only when LEDGERENTRIES.LIST had no
                                    ' entries, because Counter is already above 0 otherwise.
                                    If Counter = 0 Then
                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try


                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If
                                        Dim TransactionType As String = Nothing
                                        Try
                                            ' SelectSingleNode returns the first match, so only
                                            ' the first bank allocation's transaction type is
                                            ' used. Without one, the cell gets no value.
                                            TransactionType = ALD.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(10).Value = TransactionType
                                    Else
                                        Try
                                            DGV_Display_BT.Refresh()
                                            DGV_Display_BT.ColumnCount = 11
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display_BT.Rows.Add()
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = AmtCR
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = TransType
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = VchNo
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = PartyLedName

                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If

                                        Dim TransactionType As String = Nothing
                                        Try
                                            TransactionType = ALD.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(10).Value = TransactionType
                                    End If
                                    Counter = Counter + 1
                                Next
                            Catch ex As Exception
                            End Try
                            Try
                                ' The inventory allocations come third. Their first entry fills
                                ' the voucher's first row only when both earlier lists were empty,
                                ' and their rows get no transaction type.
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
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_Display_BT.Refresh()
                                            DGV_Display_BT.ColumnCount = 11
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display_BT.Rows.Add()
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(0).Value = AmtCR
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(2).Value = TransType
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(3).Value = VchNo
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(6).Value = PartyLedName

                                        Dim Ledname As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            Ledname = ALD.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = ALD.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(1).Value = Ledname
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = TotalAmount(1).Replace("-₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim TotalAmount() As String
                                                TotalAmount = LedAmount.Split("=")
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = TotalAmount(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_Display_BT.Rows(DGV_Display_BT.RowCount - 1).Cells(5).Value = LedAmount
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
                ' The parent lookup runs inside the ledger loop and scans the whole grid each
                ' time, so rows of earlier ledgers are matched again and receive the same values.
                If Chk_Parent_BT.Checked = True Or Chk_PrimaryGrp_BT.Checked = True Then
                    Try
                        Dim connection As New System.Data.Odbc.OdbcConnection()
                        Dim dt_BalanceSheet As New DataTable
                        Try
                            ' The DSN is chosen by pointer size in the same way as in the
                            ' separate-sheet branch.
                            If IntPtr.Size = 4 Then '32-bit
                                connection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            ElseIf IntPtr.Size = 8 Then '64-bit
                                connection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                            End If
                        Catch ex As Exception

                        End Try
                        Dim Query As String = ""
                        Query = ""
                        Query = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                        ' Open and Fill are not inside a Finally here. An exception from either
                        ' goes to the empty outer Catch, and columns 8 and 9 stay unfilled for
                        ' this ledger.
                        connection.Open()
                        Dim dataadapter As New System.Data.Odbc.OdbcDataAdapter(Query, connection)
                        dataadapter.Fill(dt_BalanceSheet)
                        connection.Close()
                        Try
                            For Each row As DataRow In dt_BalanceSheet.Rows
                                For intC As Integer = 0 To DGV_Display_BT.RowCount - 1
                                    ' Names are matched ignoring case, and a row matched by
                                    ' several ledgers keeps the parent and primary group of the
                                    ' last one.
                                    If LCase(row.Item(0)) = LCase(DGV_Display_BT.Rows(intC).Cells(1).Value) Then
                                        DGV_Display_BT.Rows(intC).Cells(8).Value = row.Item(1)
                                        DGV_Display_BT.Rows(intC).Cells(9).Value = row.Item(2)
                                    End If
                                Next
                            Next
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                    End Try


                End If
                Try
                    ' The cleanup runs once per ledger over the whole grid. Rows cleaned for an
                    ' earlier ledger already hold only digits and '.', so another pass leaves them
                    ' unchanged.
                    For i As Integer = 0 To DGV_Display_BT.Rows.Count - 1
                        If Not DGV_Display_BT.Rows(i).Cells(4).Value Is Nothing Then
                            ' '-' is removed explicitly first, although the filter below would
                            ' drop it anyway.
                            DGV_Display_BT.Rows(i).Cells(4).Value = DGV_Display_BT.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                            Dim DrAmt As String = CStr(DGV_Display_BT.Rows(i).Cells(4).Value)
                            ' Visual Basic treats Nothing as "" here, so an empty amount skips the
                            ' filter.
                            If DrAmt <> Nothing Then
                                ' Each character that is not '.' or a digit is removed from the
                                ' whole string, so "₹ 2,500.00" becomes "2500.00".
                                For Each c In DrAmt
                                    Select Case c
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c : Continue For
                                        Case Else : DrAmt = DrAmt.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_Display_BT.Rows(i).Cells(4).Value = DrAmt
                        End If
                        If Not DGV_Display_BT.Rows(i).Cells(5).Value Is Nothing Then
                            ' CStr turns a Decimal sum into text in the current culture before
                            ' filtering.
                            Dim CrAmt As String = CStr(DGV_Display_BT.Rows(i).Cells(5).Value)
                            If CrAmt <> Nothing Then
                                For Each c In CrAmt
                                    Select Case c
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c : Continue For
                                        Case Else : CrAmt = CrAmt.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_Display_BT.Rows(i).Cells(5).Value = CrAmt
                        End If
                    Next
                Catch ex As Exception
                End Try
                Dim rcout2 As Integer = DGV_Display_BT.Rows.Count
                DGV_Display_BT.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_Display_BT.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' GFName is set for every ledger, and the caller sets it back to "BankTrans"
                ' afterwards.
                GFName = "CashBank_Transactions"

            Next
            ' With no rows at all, the method returns with a message before any sheet is added.
            If DGV_Display_BT.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Dim xlWorkSheet2 As Object
            ' The new sheet goes before the active sheet and becomes active. All following steps
            ' work on ActiveSheet.
            xlWorkSheet2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim bs_Name As String = "Bank_Transaction"
            Try
                ' The sheet name comes from ListOfSheetNames("Bank_Transaction"). If assigning it
                ' throws, the Catch tries SheetFileName followed by the current second (0 to 59).
                SheetFileName = ListOfSheetNames(bs_Name)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
            End Try
            Try
                ' Delimiters runs in its own Try before the paste.
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 receives the grid header texts, which the optional-column removal below
            ' matches by exact text.
            For j As Integer = 0 To DGV_Display_BT.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_Display_BT.Columns(j).HeaderText.ToString
            Next
            Dim xlRange_H As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            xlRange_H.Range("A1", missing).EntireRow.Font.Bold = True
            ' Headers are left out of the copied text because row 1 was already written from the
            ' grid headers above.
            DGV_Display_BT.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display_BT.SelectAll()
            Dim dataInClipboard As String = TryCast(DGV_Display_BT.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' The user's clipboard contents are replaced by the grid text and cleared after
            ' pasting.
            Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
            ' The target runs from A2 to the column named by ConvertToLetter(ColumnCount) on row
            ' RowCount + 1, so 11 columns and 250 rows end on row 251.
            xlRange_H.Range("A2:" & ConvertToLetter(DGV_Display_BT.ColumnCount) & DGV_Display_BT.RowCount + 1, missing).Select()
            xlRange_H.Paste()
            Clipboard.Clear()
            ' releaseObject1 is given the sheet reference once the paste is done.
            releaseObject1(xlRange_H)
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
            ' Fitting again after the header is bolded lets the widths account for the bold text.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' The counter is an Object, so j + 1 is evaluated by late binding. Columns wider than
            ' 80 character widths are cut back to 80 and wrapped.
            For j As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select()
            Next
            Try
                ' Columns A, D, E and F are right-aligned, and Cells on Application refers to the
                ' active sheet.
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
                ' E and F are the debit and credit columns here, and both get the Comma style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns are scanned from 15 down to 1, so a deletion never shifts a column still
                ' to be checked. Deleting column 8 moves column 9 into 8 after 9 has already been
                ' checked.
                Dim y As Integer = 15
                Do While y >= 1
                    If Chk_PrimaryGrp_BT.Checked = False Then
                        ' Headers must match exactly. An unticked option removes its column
                        ' wherever that column stands.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Parent_BT.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_Narration_BT.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_PartyName_BT.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, y).Value = "PartyLedgerName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(y).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                    If Chk_TransType_BT.Checked = False Then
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
                ' The fallback file is removed once the combined sheet is built, whether or not it
                ' was used.
                If IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try

            Catch ex As Exception
            End Try

            ' Balance rows are fetched once, after all ledgers, and appended to the combined
            ' sheet.
            If Chk_OBCB_BT.Checked = True Then
                ' rcout is a row number here: the first row below the pasted data.
                Dim rcout As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Dim StartDate12 As String = Nothing
                Dim EndDate12 As String = Nothing
                StartDate12 = Trim(Txt_StartingPeriod_BT.Text)
                EndDate12 = Trim(Txt_EndingPeriod_BT.Text)
                Dim OpBal As String = Nothing
                Dim ClsBal As String = Nothing
                ' The period text is passed through EscapeSqlLiteral before being placed between
                ' quotes. The seven columns match the layout used for the separate sheets.
                OpBal = "'" & EscapeSqlLiteral(Txt_StartingPeriod_BT.Text) & "'" & " as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                ClsBal = "'" & EscapeSqlLiteral(Txt_EndingPeriod_BT.Text) & "'" & " as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"
                Try
                    ' qrt is typed as Excel.QueryTable, so each QueryTables.Add result is
                    ' converted to that type when assigned.
                    Dim qrt As Excel.QueryTable
                    Dim ObjCon As Object = Nothing
                    Dim RecSet As Object = Nothing
                    Try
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
                            If Rb_OBCBAll_BT.Checked = True Then
                                ' Ledger is the form-level field, so after the loop it holds the
                                ' name of the last ticked ledger, passed here through
                                ' EscapeSqlLiteral.
                                RecSet.Open("Select " & OpBal & " from  Ledger Where $Name = '" & EscapeSqlLiteral(Ledger) & "'", ObjCon, 1, 3)
                            ElseIf Rb_OBCBGrZero_BT.Checked = True Then
                                ' The "> 0" option returns no opening row for a zero or negative
                                ' opening balance.
                                RecSet.Open("Select " & OpBal & " from  Ledger Where $Name = '" & EscapeSqlLiteral(Ledger) & "' And $OpeningBalance > 0", ObjCon, 1, 3)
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
                    ' The new temporary sheet becomes active before the query tables are added.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        ' When the name is already taken, the Catch appends '_' and the current
                        ' second, and TblName keeps the actual name for the delete further down.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                        TblName = "TrailBalance"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance" & "_" & Now.Second
                        TblName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try
                    ' The opening query's field names land in row 1 and its row beneath them.
                    qrt = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RecSet, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    qrt.Refresh()
                    Try
                        RecSet = CreateObject("ADODB.Recordset")
                        RecSet.CursorLocation = 3
                        RecSet.Open("Select " & ClsBal & " from  Ledger Where $Name ='" & EscapeSqlLiteral(Ledger) & "'", ObjCon, 1, 3)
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
                    ' rcout1 is the first empty row under the opening block. The closing query
                    ' writes its own header row there.
                    Dim rcout1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    qrt = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RecSet, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & rcout1))
                    cDs = New DataSet()
                    qrt.Refresh()
                    ' The connection is closed after both refreshes, and the reference is dropped.
                    ObjCon.Close()
                    ObjCon = Nothing

                    Try
                        ' StartDate1 and EndDate1 are converted to Date by assignment. A value
                        ' that cannot be converted throws into the Catch, which skips the copy.
                        Dim StartDate2 As Date = StartDate1
                        Dim Enddate2 As Date = EndDate1

                        Globals.ThisAddIn.Application.DisplayAlerts = False

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        Dim r As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                        r.Select()
                        Dim Del As Object = Globals.ThisAddIn.Application.Selection
                        ' '$' is removed from the header names in row 1.
                        Del.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Rows(rcout1 & ":" & rcout1).select()
                        Dim row As Object = Globals.ThisAddIn.Application.Selection
                        ' Deleting the second header row moves the closing rows up, so they start
                        ' at rcout1.
                        row.entirerow.delete(Shift:=Excel.XlDirection.xlUp)
                        Dim rowcountTD2 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                        ' Rows above rcout1 get the start date and the rest get the end date. With
                        ' rcout1 3 and three used rows, row 2 gets the start and row 3 the end.
                        For i = 2 To rowcountTD2
                            If i < rcout1 Then
                                Globals.ThisAddIn.Application.Cells(i, 1).value = StartDate2
                            Else
                                Globals.ThisAddIn.Application.Cells(i, 1).value = Enddate2
                            End If
                            Try
                                ' A balance of -800 gives Debit 800 and Credit 0, and a balance of
                                ' 1200 gives Credit 1200 and Debit 0.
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
                        ' After the balance column goes, Debit and Credit sit in columns E and F,
                        ' the same columns as on the combined sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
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


                        Dim xlrng As String
                        xlrng = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        ' As before, "$A$1" becomes "$A$2", so the sort and the copy leave the
                        ' header row out.
                        xlrng = xlrng.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(xlrng).select()
                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            .SortFields.Clear()
                            ' Rows are sorted by the selection's second column, the ledger name.
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.range(xlrng).select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                        ' The rows are pasted from rcout, the first row under the data.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rcout).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        xlrng = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        xlrng = xlrng.Replace("$A$1", "$A$2")
                        ' The combined sheet is sorted by column B, again leaving the header out.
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

                        Try
                            ' The combined sheet is then sorted by date in column A and voucher
                            ' number in column D over the whole sheet, with row 1 as the header.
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
                        Try
                            ' The format of A2 is copied down column A, so the balance dates look
                            ' like the voucher dates.
                            Globals.ThisAddIn.Application.Range("A2").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Globals.ThisAddIn.Application.Range("A2").Select()
                        Catch ex As Exception
                        End Try
                        ' Alerts are off, so the temporary sheet is deleted without a prompt.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete()
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        Try
                            ' Columns A, D, E and F are right-aligned again after the paste.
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
                        ' A failure in the copy step only ends the progress display.
                        EndProgressBar()
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                End Try

            End If

            Try
                ' Both calls run in one Try, so a failure in the first skips the second.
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
            ' Any exception that escapes restores screen updating and alerts before
            ' SingleWorkSheet returns to the caller.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
