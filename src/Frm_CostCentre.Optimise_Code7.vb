' Parses the voucher XML in responseFromTallyServer and appends rows to M_DGV_DisplayExt: a header
' row per voucher with date, type, number, party and narration, then one row per further ledger
' entry, all-ledger entry and inventory accounting allocation. With M_Chk_CostCentre1 checked, the
' cost-centre allocations of all-ledger entries go either into four column groups chosen through
' Ary_ListOfCC (Row-Wise) or down columns 8 to 11 (Column-Wise), with rows appended as needed.
' Prev_FirstRow and Ary_TransWithoutCC_Month carry state from one voucher to the next, so a
' voucher whose all-ledger entries had no categories can be blanked afterwards. The
' M_Rb_Ext_Select path does the same for vouchers of checked types only.
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports System.Net.WebRequestMethods
Imports Newtonsoft.Json
Imports System.IO
Imports System.Math

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the vouchers in responseFromTallyServer in M_DGV_DisplayExt, appending to whatever
    ''' rows the grid already holds; nothing is removed. Columns: 0 date, 1 ledger, 2 voucher type,
    ''' 3 number, 4 amounts whose text has a minus sign, 5 other amounts, 6 party and 7 narration.
    ''' Cost centres follow in four groups of category, cost centre, minus amount and other amount
    ''' at 8-11, 12-15, 16-19 and 20-23. With neither M_Rb_Ext_All nor M_Rb_Ext_Select checked
    ''' nothing happens.
    ''' </summary>
    Private Sub Optimise_Code7()
        ' The M_Rb_Ext_Select branch repeats this whole parse with a voucher-type filter added.
        ' The column and row rules here apply there as well.
        If M_Rb_Ext_All.Checked = True Then

            ' Replace works on the field itself, so after this call responseFromTallyServer keeps
            ' a space in place of each Chr(5), and any later reader of the field sees the changed
            ' text. When the field is Nothing, Replace throws and this catch discards the
            ' exception. The parse below then fails as well, because the StringReader constructor
            ' rejects Nothing, and control passes to the file fallback with GetNewXMLFile
            ' receiving Nothing.
            Try
                ' XML 1.0 does not allow control characters such as Chr(5), and XmlDocument.Load
                ' rejects a document containing one. Replacing it with a space lets the direct
                ' parse succeed instead of falling back to the file.
                responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")

            Catch ex As Exception

            End Try

            ' Any exception not caught further in stops the whole listing, and rows already added
            ' stay in the grid.
            Try

                ' A new XmlDocument is built on every call, so nothing parsed by an earlier call
                ' carries over. What does survive between calls is the grid and class-level lists
                ' such as Ary_TransWithoutCC_Month. That is why Prev_FirstRow starts at the
                ' current row count: on the first voucher RowCount - Prev_FirstRow is 0, so
                ' leftover flags from an earlier call cannot empty any existing row.
                Dim xmlDoc As New XmlDocument
                ' A document that parses but has no VOUCHER at the expected path never reaches the
                ' fallback; it gives an empty node list, the loop body never runs, and no row is
                ' added. The exception raised by the string parse is discarded without being
                ' looked at, so malformed XML and a Nothing string take the same fallback route.
                Try

                    ' When parsing fails, the document is reloaded from the fixed test_Db.XML
                    ' under pfFolderPath, so GetNewXMLFile must have written that file. If that
                    ' load also fails, the outer catch ends the method with no rows added.
                    xmlDoc.Load(New IO.StringReader(responseFromTallyServer))

                Catch ex As Exception

                    'REMOVE special characters from the string and save to make new XML file
                    GetNewXMLFile(responseFromTallyServer)

                    'Load new XML file
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' The path is absolute, so it is evaluated from the document root; VOUCHER
                ' elements anywhere else are ignored. An empty result adds no rows.
                Dim nodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' Each pass first acts on the flags left by the previous voucher. The last
                ' voucher's flags are still in Ary_TransWithoutCC_Month when this loop ends.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Vouchers are handled in document order, and each pass only appends below the
                ' rows already in the grid. Within a pass the steps run in a fixed order: the
                ' check on the previous voucher's flags, the header fields and header row, the
                ' LEDGERENTRIES.LIST rows, the ALLLEDGERENTRIES.LIST rows with their cost centres,
                ' and last the inventory allocations. Most steps have their own Try, so a failure
                ' usually costs one field or one list, not the whole voucher.
                For Each T_node As XmlNode In nodeList

                    'Rows added for past vouchers which does not have cost centres
                    Try
                        ' Ary_TransWithoutCC_Month still holds the previous voucher's flags here;
                        ' it is cleared only further down. "1" marks an all-ledger entry with no
                        ' categories and "0" one with categories. Flags are added only in
                        ' Column-Wise with Rb_Monthly_CCVouchers checked. If no "0" is present,
                        ' all the previous voucher's rows are emptied. An empty list has no "0"
                        ' but nothing is blanked for it.
                        If Ary_TransWithoutCC_Month.Contains("0") Then

                        Else

                            ' The previous voucher's rows run from Prev_FirstRow to the bottom.
                            Dim M_Counter As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)

                            ' Works up from the bottom, from row RowCount - 1 to the previous
                            ' voucher's first row.
                            For M_Counter_Ctrl As Integer = 1 To M_Counter

                                ' Cells 0 to 29 are every column this method writes; column 30 of
                                ' the 31 is never set.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(0).Value = ""
                                ' Example: with RowCount 10 and Prev_FirstRow 7, M_Counter is 3,
                                ' so M_Counter_Ctrl 1, 2 and 3 address rows 9, 8 and 7, exactly
                                ' the three rows the previous voucher appended. RowCount does not
                                ' change during this loop because no row is added or removed here,
                                ' so the same subtraction stays correct on every pass.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(6).Value = ""
                                ' Rows are emptied in place rather than removed, so the grid keeps
                                ' its length and no index shifts. The blank rows stay between the
                                ' earlier vouchers and the one about to be appended, so a blanked
                                ' voucher still occupies as many rows as it had.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(7).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(8).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(9).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(10).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(11).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(12).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(13).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(14).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(15).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(16).Value = ""
                                ' Cells 8, 12 and 16 get "" here rather than staying Nothing.
                                ' Optimise_Code5 removes only rows whose cells 8, 12 and 16 are
                                ' all Nothing, so a row emptied by this block is kept by that
                                ' filter and stays visible as an empty line.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(17).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(18).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(19).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(20).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(21).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(22).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(23).Value = ""
                                ' Columns 24 to 29 are never filled by this method; Optimise_Code5
                                ' writes ledger and cost-centre parents into them by name lookup.
                                ' Emptying them too keeps the blanked row uniform across every
                                ' column that either method touches.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(28).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(29).Value = ""
                            Next

                        End If
                    Catch ex As Exception

                    End Try

                    ' Dim with an initializer inside the loop runs on each pass, so every voucher
                    ' starts from "" or Nothing and a field that cannot be read shows as an empty
                    ' cell rather than the previous voucher's value. The two starting values
                    ' differ in effect: "" fields are written as empty text, while Nothing fields
                    ' leave the cell value unset, which matters to code that tests cells with Is
                    ' Nothing.
                    Dim M_NodeVchDate As String = ""
                    Dim M_NodeVchType As String = ""
                    Dim M_NodeVchNumber As String = ""
                    Dim M_NodePartyName As String = ""
                    ' Despite its name, M_NodeStockItem holds a cost-centre CATEGORY text, while
                    ' M_NodeLedName holds a cost centre's NAME and M_NodeAmount_Place its AMOUNT.
                    ' All three are set back to "" at the start of each category, so a category
                    ' whose CATEGORY read fails has "" here rather than the text of the category
                    ' before it.
                    Dim M_NodeStockItem As String = Nothing
                    Dim M_NodeLedName As String = Nothing
                    Dim M_NodeAmount_Place As String = Nothing
                    ' M_NodeDocVchDate stays Nothing when DATE is missing or shorter than eight
                    ' characters, because the date block below assigns it only inside its length
                    ' test. Column 0 of every row of that voucher is then left unset rather than
                    ' showing a partial date.
                    Dim M_NodeDocVchDate As String = Nothing
                    Dim M_NodeDocVchType As String = Nothing
                    Dim M_NodeDocVchNumber As String = Nothing
                    Dim M_NodeDocLedgerName As String = Nothing
                    Dim M_NodeDocAmount_Place As String = Nothing
                    Dim M_NodeNarration As String = Nothing
                    ' Starting at "NO" keeps the "Yes" test false whenever the ISOPTIONAL read
                    ' never happens, for example when a missing DATE, VOUCHERTYPENAME or
                    ' VOUCHERNUMBER stops the shared Try early. Any text other than "yes" in some
                    ' mix of case, such as "Y" or "1", also leaves the voucher number without a
                    ' prefix.
                    Dim M_NodeIsOptional As String = "NO"

                    'Clear arraylist which will hold months where CC not mentioned
                    Ary_TransWithoutCC_Month.Clear()

                    ' All four reads share one Try, so the first missing element stops the rest. A
                    ' missing DATE also leaves type and number empty and skips the Attendance
                    ' check.
                    Try
                        ' A missing element makes SelectSingleNode return Nothing, and reading
                        ' InnerText then throws.
                        M_NodeVchDate = T_node.SelectSingleNode("DATE").InnerText
                        ' The type text is stored unchanged: column 2 shows it exactly as read,
                        ' and the Attendance test right below compares it with =, not through
                        ' LCase as the ISOPTIONAL test does. A missing VOUCHERTYPENAME throws
                        ' here, after DATE was read, so the voucher keeps its date but has an
                        ' empty type and number.
                        M_NodeVchType = T_node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' Attendance vouchers are skipped before any row is added, after the
                            ' flag list was cleared; Continue For leaves this Try for the next
                            ' voucher.
                            If M_NodeVchType = "Attendance" Then
                                ' Skipping here happens after the flag list was cleared and before
                                ' Prev_FirstRow is moved, so Prev_FirstRow still points at the
                                ' earlier voucher's first row. At the next voucher the empty list
                                ' gives M_Counter 0, so nothing is emptied, neither for the
                                ' skipped voucher nor again for the one before it.
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try
                        ' A missing VOUCHERNUMBER leaves the number "" and skips the ISOPTIONAL
                        ' check.
                        M_NodeVchNumber = T_node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        ' Only the text "yes", in any mix of case, adds the prefix, because both
                        ' sides are lowered before comparing. The number itself is kept as text,
                        ' so leading zeros, slashes and letters in VOUCHERNUMBER reach column 3
                        ' unchanged.
                        M_NodeIsOptional = T_node.SelectSingleNode("ISOPTIONAL").InnerText
                        ' Compared ignoring case. If ISOPTIONAL is missing, the read throws first
                        ' and the number stays without a prefix.
                        If LCase(M_NodeIsOptional) = LCase("Yes") Then
                            ' No space is inserted: "12" becomes "(Optional)12".
                            M_NodeVchNumber = "(Optional)" & M_NodeVchNumber
                        End If

                    Catch ex As Exception

                    End Try

                    ' A missing PARTYNAME leaves the party "".
                    Try
                        ' InnerText joins the text of all descendant nodes, so a PARTYNAME with
                        ' nested elements is shown as their combined text. An empty PARTYNAME
                        ' element and a missing one both end with "", but only the missing one
                        ' passes through the catch.
                        M_NodePartyName = T_node.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try

                    ' A missing NARRATION leaves Nothing, shown as an empty cell.
                    Try
                        ' The narration keeps any line breaks and surrounding spaces it has, since
                        ' InnerText is stored without trimming. Only the first row of each voucher
                        ' receives it, so anything that filters or sorts the grid by narration
                        ' finds it on header rows alone.
                        M_NodeNarration = T_node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    'Convert date into readable format
                    Try
                        '20230422
                        If M_NodeVchDate IsNot Nothing AndAlso M_NodeVchDate.Length >= 8 Then
                            ' CDate parses "dd/mm/yyyy" built from the yyyymmdd text under the
                            ' current culture. Its result is overwritten on the next line, so it
                            ' only decides whether the catch runs. Example: "20230422" gives
                            ' "22/04/2023".
                            M_NodeDocVchDate = CDate(M_NodeVchDate.Substring(6, 2) & "/" & M_NodeVchDate.Substring(4, 2) & "/" & M_NodeVchDate.Substring(0, 4))

                            ' Displayed as day, getMonthName of the two-digit month, and year:
                            ' "20230422" gives "22 " & getMonthName("04") & " 2023". Characters
                            ' after the eighth are ignored.
                            M_NodeDocVchDate = M_NodeVchDate.Substring(6, 2) & " " & getMonthName(M_NodeVchDate.Substring(4, 2)) & " " & M_NodeVchDate.Substring(0, 4)

                        End If

                    Catch ex As Exception

                        ' Reached when CDate rejects the text, for example "22/04/2023" under a
                        ' month-first culture. The same text is built here, so the display does
                        ' not depend on culture. A DATE shorter than 8 characters, or a missing
                        ' DATE, never reaches here.
                        M_NodeDocVchDate = M_NodeVchDate.Substring(6, 2) & " " & getMonthName(M_NodeVchDate.Substring(4, 2)) & " " & M_NodeVchDate.Substring(0, 4)
                    End Try

                    ' ColumnCount is set before every row because each new row needs cells up to
                    ' index 29 for the writes that follow. Setting it to the count the grid
                    ' already has changes nothing, a smaller grid gains columns, and a grid with
                    ' more than 31 columns loses those past index 30, since DataGridView removes
                    ' columns from the end when ColumnCount is lowered.
                    Try
                        ' Refresh forces an immediate repaint, so the grid is redrawn once for
                        ' every row added while the vouchers are parsed. The display stays current
                        ' during a long run, at the cost of one repaint per row.
                        M_DGV_DisplayExt.Refresh()
                        ' Re-set before each new row. Setting ColumnCount throws on a data-bound
                        ' grid, and that is swallowed, leaving the existing columns. Writes go up
                        ' to index 29, so the grid needs at least 30 columns.
                        M_DGV_DisplayExt.ColumnCount = 31

                    Catch ex As Exception

                    End Try

                    ' The header row is added before any entry is read, so a voucher with no
                    ' entries still shows one row with empty ledger and amount cells. Every write
                    ' uses RowCount - 1, which must be this row. A new-row placeholder at the
                    ' bottom (AllowUserToAddRows) would make RowCount - 1 that placeholder.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' Prev_FirstRow was set just before this Add, so, with no new-row placeholder,
                    ' it is the index of this header row. Example: a grid already holding 12 rows
                    ' gets Prev_FirstRow 12, the header row becomes row 12, and the voucher's
                    ' later rows follow from 13 onward.
                    M_DGV_DisplayExt.Rows.Add()

                    ' Column 0 receives the display text built in the date block. A DATE such as
                    ' "20230431" fails CDate in any culture, since neither 31 April nor month 31
                    ' is valid, so the catch builds "31 " & getMonthName("04") & " 2023" and the
                    ' impossible date is shown as given.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = M_NodeDocVchDate
                    ' Column 2 takes the voucher type as read, so type names that differ only in
                    ' case or spacing show as different types; nothing here brings them to one
                    ' form.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = M_NodeVchType

                    ' Column 3 carries the "(Optional)" prefix when one was added. Example: two
                    ' vouchers both numbered "12", one of them optional, show as "12" and
                    ' "(Optional)12", so anything that groups rows by the text in column 3 keeps
                    ' them apart.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = M_NodeVchNumber
                    ' Column 6 gets "" rather than Nothing when PARTYNAME is missing, because
                    ' M_NodePartyName starts as "", while a missing narration leaves column 7 as
                    ' Nothing. Both look empty on screen, but a test with Is Nothing tells them
                    ' apart.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = M_NodePartyName
                    ' Narration is written only on the voucher's first row.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = M_NodeNarration

                    ' The dot is part of the element name, not an XPath step. SelectNodes returns
                    ' only direct children of the voucher, in document order.
                    Dim M_NodeLst As XmlNodeList = T_node.SelectNodes("LEDGERENTRIES.LIST")

                    ' M_Cnt counts entries across LEDGERENTRIES, ALLLEDGERENTRIES and the
                    ' inventory allocations below. While it is 0, the next entry fills the row
                    ' already added for the voucher; after that, every entry appends a row.
                    Dim M_Cnt As Integer = 0

                    ' All LEDGERENTRIES.LIST rows of a voucher are written before any
                    ' ALLLEDGERENTRIES.LIST or inventory allocation rows, whatever their
                    ' interleaving in the XML, because the three lists are walked one after
                    ' another. An empty list moves straight on to the all-ledger entries with
                    ' M_Cnt still 0, so the first all-ledger entry then fills the header row.
                    For Each L_Node As XmlNode In M_NodeLst

                        ' The voucher's first entry goes on its header row, so a voucher with one
                        ' entry takes one row.
                        If M_Cnt = 0 Then

                            ' Reset for each entry, so a failed read yields an empty ledger cell
                            ' and an empty amount. An empty amount contains neither a minus sign
                            ' nor "=", so it is written to column 5 as "" and column 4 stays
                            ' unset.
                            Dim M_NodeLedNameX As String = ""
                            Dim M_NodeAmt_PlaceX As String = ""

                            ' Both reads share one Try, and LEDGERNAME is read first. A missing
                            ' LEDGERNAME therefore leaves both strings empty even when AMOUNT
                            ' exists, while a missing AMOUNT keeps the ledger name and leaves only
                            ' the amount empty.
                            Try
                                M_NodeLedNameX = L_Node.SelectSingleNode("LEDGERNAME").InnerText
                                ' AMOUNT's InnerText is the element's full text, so any sign,
                                ' currency sign, spacing or "=" inside it reaches the tests below
                                ' unchanged; no number parsing takes place anywhere in this
                                ' method.
                                M_NodeAmt_PlaceX = L_Node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            ' Column 1 is the cell Optimise_Code5 matches, ignoring case, against
                            ' its ledger list to fill columns 24 and 25. The name is stored
                            ' untrimmed, so a name read with extra spaces does not match a list
                            ' entry without them.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeLedNameX
                            ' Column 4 takes amounts whose text has a minus sign anywhere, and
                            ' column 5 takes all others. The text is kept as a string, not parsed
                            ' as a number. Example: "-1500.00" goes to column 4 as "1500.00", and
                            ' "2500.00" goes to column 5 unchanged.
                            If M_NodeAmt_PlaceX.Contains("-") = True Then
                                ' Example without the sign sequence: "a = -100.00" splits into "a
                                ' " and " -100.00"; the Replace finds no "-" followed by
                                ' ChrW(8377) and a space, so column 4 gets " -100.00" with its
                                ' minus sign and leading space. The minus is removed from the part
                                ' after "=" only when it directly precedes the sign and a space.
                                If M_NodeAmt_PlaceX.Contains("=") = True Then
                                    ' Text holding "=" is split on it, and only the part after the
                                    ' first "=" is kept; any later parts are dropped. The minus
                                    ' test above looked at the whole text, including the part
                                    ' before "=".
                                    Dim M_Amt_Place() As String = M_NodeAmt_PlaceX.Split("=")
                                    ' Removes "-" followed by ChrW(8377), the rupee sign, and a
                                    ' space. Example: "x = -₹ 750.00" splits into "x " and " -₹
                                    ' 750.00", leaving " 750.00" with its leading space.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amt_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                Else
                                    ' Without "=", every minus sign in the text is removed, not
                                    ' only a leading one. Example: "-1,200.00" becomes "1,200.00".
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeAmt_PlaceX.Replace("-", "")
                                End If

                            Else
                                ' A positive amount with "=" keeps only the part after the first
                                ' "=".
                                If M_NodeAmt_PlaceX.Contains("=") = True Then
                                    ' Text that ends at "=" gives an empty second part. Example:
                                    ' "total=" has no minus sign, splits into "total" and "", and
                                    ' writes "" to column 5, so the header row shows no amount
                                    ' although the AMOUNT element had text.
                                    Dim M_Amount_Place() As String = M_NodeAmt_PlaceX.Split("=")
                                    ' Removes the rupee sign with a space on each side. Example:
                                    ' "x = ₹ 300.00" gives parts "x " and " ₹ 300.00", and the
                                    ' second becomes "300.00". A sign not preceded by a space
                                    ' stays in the text.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                Else
                                    ' Positive amounts without "=" are shown exactly as received.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeAmt_PlaceX
                                End If

                            End If

                        Else

                            ' Later entries repeat date, type, number and party so each row reads
                            ' on its own. Narration is written only on the voucher's first row.
                            Try
                                ' Later entries get the same column reset before their own row is
                                ' added. A failure of the reset is swallowed and the Add below
                                ' still runs, so the row appears even on a grid whose column count
                                ' cannot be changed.
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31

                            Catch ex As Exception

                            End Try

                            ' A new row per entry after the first; all writes that follow target
                            ' this last row.
                            M_DGV_DisplayExt.Rows.Add()

                            ' These writes address the row added just above through RowCount - 1,
                            ' so they must stay after the Add; placed before it, they would
                            ' overwrite the previous entry's row. Date, type and number come from
                            ' the locals read once per voucher, so every row of the voucher shows
                            ' the same text.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = M_NodeDocVchDate
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = M_NodeVchType

                            ' Column 3 repeats the number with any "(Optional)" prefix, so every
                            ' row of an optional voucher is marked, not just its header row.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = M_NodeVchNumber
                            ' Narration is not repeated on entry rows after the first.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = M_NodePartyName

                            Dim M_NodeDocLedgerNameX As String = ""
                            Dim M_NodeDocAmount_PlaceX As String = ""

                            ' One Try covers both reads, as for the first entry. With LEDGERNAME
                            ' missing the row still gets the voucher fields, an empty ledger cell
                            ' and "" in column 5; with AMOUNT missing it keeps its ledger name and
                            ' shows an empty amount.
                            Try
                                M_NodeDocLedgerNameX = L_Node.SelectSingleNode("LEDGERNAME").InnerText
                                M_NodeDocAmount_PlaceX = L_Node.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            ' Written even when empty, so a row for an unreadable entry still
                            ' appears with the voucher's date, type, number and party, and M_Cnt
                            ' still counts it.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                            ' Same sign rule: a minus anywhere goes to column 4 with the signs
                            ' removed, and anything else to column 5.
                            If M_NodeDocAmount_PlaceX.Contains("-") = True Then

                                If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                    Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                    ' Example: "a = -" & ChrW(8377) & " 40.00" splits into "a "
                                    ' and " -" & ChrW(8377) & " 40.00"; removing the sign sequence
                                    ' leaves " 40.00", keeping the space that stood before the
                                    ' minus.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                Else
                                    ' Example: "-75.25 Dr" becomes "75.25 Dr"; letters and spaces
                                    ' stay in the cell here, and only Optimise_Code5 reduces
                                    ' columns 4 and 5 to digits and dots.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                End If

                            Else
                                If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                    Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                    ' Only the sequence space, sign, space is removed. Example: a
                                    ' second part " " & ChrW(8377) & "90.00", with no space after
                                    ' the sign, is left as it is, so the sign stays in column 5.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                Else
                                    ' Unsigned text without "=" is copied unchanged, including any
                                    ' currency text or spacing around the number; only
                                    ' Optimise_Code5 strips such characters from columns 4 and 5.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                End If

                            End If

                        End If
                        ' Counted whether or not LEDGERNAME and AMOUNT could be read, so a failed
                        ' read still moves later entries onto new rows.
                        M_Cnt = M_Cnt + 1
                    Next   'Next for ' LEDGERENTRIES.LIST'

                    ' Any exception inside the all-ledger loop not caught nearer ends the loop for
                    ' this voucher only. The inventory allocations below still run with M_Cnt as
                    ' counted so far.
                    Try
                        ' Direct children named ALLLEDGERENTRIES.LIST; nested lists are not
                        ' included.
                        Dim M_NodeLst_AllLedEnt As XmlNodeList = T_node.SelectNodes("ALLLEDGERENTRIES.LIST")

                        ' Entries are processed in document order; each after the voucher's first
                        ' entry appends a row.
                        For Each L_Node_AllLedEnt As XmlNode In M_NodeLst_AllLedEnt

                            ' True only when the voucher had no LEDGERENTRIES.LIST children; this
                            ' entry then fills the header row.
                            If M_Cnt = 0 Then

                                ' Fresh strings for the header-row case. A failed read leaves the
                                ' ledger and amount cells empty, and the entry is still counted in
                                ' M_Cnt afterwards, so the next all-ledger entry appends its own
                                ' row.
                                Dim M_NodeDocLedgerNameX As String = ""
                                Dim M_NodeDocAmount_PlaceX As String = ""

                                Try

                                    ' LEDGERNAME is stored as read, including any leading or
                                    ' trailing spaces; the case-insensitive lookup in
                                    ' Optimise_Code5 compares the text without trimming, so those
                                    ' spaces decide whether a parent is found.
                                    M_NodeDocLedgerNameX = L_Node_AllLedEnt.SelectSingleNode("LEDGERNAME").InnerText
                                    ' A missing AMOUNT throws after the ledger name was read, so
                                    ' the row keeps its ledger and gets "" in column 5; the
                                    ' cost-centre part below still runs for the entry.
                                    M_NodeDocAmount_PlaceX = L_Node_AllLedEnt.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                ' With M_Cnt at 0 no row was added for this entry, so RowCount - 1
                                ' is the header row that already holds the voucher's date, type,
                                ' number, party and narration. The ledger name and amount join
                                ' those fields on the same row.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                ' Minus anywhere goes to column 4, otherwise column 5; only the
                                ' part after the first "=" is kept.
                                If M_NodeDocAmount_PlaceX.Contains("-") = True Then
                                    If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                        Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                        ' Example: "Cr = -" & ChrW(8377) & " 3,000.00" keeps "
                                        ' 3,000.00" in column 4, with its leading space and comma;
                                        ' both survive until Optimise_Code5 filters column 4.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                    Else
                                        ' Without "=", every hyphen goes, wherever it stands.
                                        ' Example: "-1-2" becomes "12", so a hyphen inside the
                                        ' text is dropped along with the sign.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                    End If

                                Else
                                    ' A positive all-ledger amount holding "=" follows the same
                                    ' split as ledger entries: only the part after the first "="
                                    ' is kept, with space, sign, space removed.
                                    If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                        Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                    End If

                                End If

                                ' TRANSACTIONTYPE is looked up under the entry's
                                ' BANKALLOCATIONS.LIST children; the slash is an XPath child step,
                                ' while the dot in each name belongs to the element name. With
                                ' several bank allocations, SelectSingleNode returns the first
                                ' match in document order. When M_Chk_CostCentre1 is unchecked no
                                ' cost centre is written below, and Optimise_Code5 drops columns 8
                                ' to 23 and 26 to 29 in that case.
                                Dim M_TranstType As String = Nothing

                                ' When the entry has no bank allocation, SelectSingleNode returns
                                ' Nothing, reading InnerText throws, the catch swallows it, and
                                ' M_TranstType stays Nothing.
                                Try
                                    M_TranstType = L_Node_AllLedEnt.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText

                                Catch ex As Exception

                                End Try

                                ' Cost centres are read only from all-ledger entries;
                                ' LEDGERENTRIES and inventory allocations never show them.
                                If M_Chk_CostCentre1.Checked = True Then
                                    ' DB_DisplayResults must be exactly "Row-Wise" or
                                    ' "Column-Wise". Any other value shows the ledger rows without
                                    ' cost centres.
                                    If DB_DisplayResults = "Row-Wise" Then

                                        ' Only direct CATEGORYALLOCATIONS.LIST children of this
                                        ' all-ledger entry are read. The count then picks the
                                        ' path: zero empties the row, any other number fills cost
                                        ' centres into the ledger row and rows appended below it.
                                        Dim C_NodeLst As XmlNodeList = L_Node_AllLedEnt.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim M_C_Node_List As Integer = 0
                                        ' The count is taken once, before any row is written; the
                                        ' grid writes below never change the node list it came
                                        ' from.
                                        M_C_Node_List = C_NodeLst.Count
                                        ' An all-ledger entry without categories has its whole row
                                        ' emptied rather than removed. On the voucher's first row
                                        ' this includes date, type, number, party and narration.
                                        ' The empty row stays in the grid.
                                        If M_C_Node_List = 0 Then
                                            ' Emptying instead of removing keeps M_Cnt and the row
                                            ' positions in step: M_Cnt is still increased for this
                                            ' entry, and the next entry appends a fresh row below
                                            ' the blank one. Example: header row 5 emptied here,
                                            ' the next entry goes on row 6.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = ""
                                            ' Cells 12 and 16 also become "", so the emptied row
                                            ' has no Nothing in any of the three cells
                                            ' Optimise_Code5 tests, and its row filter keeps the
                                            ' row.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = ""
                                            ' Columns 24 to 29 are included so this emptied row
                                            ' matches the block that empties whole vouchers; this
                                            ' method writes nothing else to them.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(24).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(25).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(26).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(27).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(28).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""

                                        Else

                                            ' These counters belong to one all-ledger entry; rows
                                            ' written for earlier entries are never revisited.
                                            Dim M_Cnt_CC_1 As Integer = 0
                                            ' M_Cnt_CC_1 is updated only after each category pass,
                                            ' so while a category is being written it still holds
                                            ' the row span of the categories before it. That fixed
                                            ' value lets every cost centre of a category be placed
                                            ' relative to the ledger row while rows are being
                                            ' appended.
                                            Dim M_Cnt_CC_2 As Integer = 0
                                            ' M_Cnt_Rows grows by four for each category visited,
                                            ' whether the category matched a slot or not. Example:
                                            ' an entry with three categories ends with M_Cnt_Rows
                                            ' at 12.
                                            Dim M_Cnt_Rows As Integer = 0

                                            ' Categories are visited in document order, and each
                                            ' picks its column group by comparing its CATEGORY
                                            ' text with the four slots, not by its position in the
                                            ' XML. Example: with slots A, B, C and D, an entry
                                            ' listing category C and then A puts C in columns 16
                                            ' to 19 and A in columns 8 to 11, both starting on the
                                            ' ledger row.
                                            For Each C_Node_Lvl As XmlNode In C_NodeLst
                                                ' Reset per category, so if this category's CATEGORY
                                                ' read fails the text is "" rather than the previous
                                                ' category's, and M_Cnt_CC_2 at 0 leaves the row
                                                ' bookkeeping unchanged.
                                                M_NodeStockItem = ""
                                                M_NodeLedName = ""
                                                M_NodeAmount_Place = ""
                                                ' M_Cnt_CC_2 counts only this category's cost
                                                ' centres; it feeds the M_Cnt_CC_1 update at the end
                                                ' of the pass.
                                                M_Cnt_CC_2 = 0

                                                ' The slots follow the order of Ary_ListOfCC. A
                                                ' category equal to entry 0 goes to columns 8-11,
                                                ' entry 1 to 12-15, entry 2 to 16-19 and entry 3 to
                                                ' 20-23. They are reloaded for every category,
                                                ' though Ary_ListOfCC is not changed in this method.
                                                Dim M_CC_1 As String = Nothing
                                                Dim M_CC_2 As String = Nothing
                                                Dim M_CC_3 As String = Nothing
                                                Dim M_CC_4 As String = Nothing

                                                ' With fewer than four entries, or no list at all,
                                                ' the missing slots stay Nothing. VB's = treats
                                                ' Nothing as "", so an empty CATEGORY text matches
                                                ' the first slot that is unset or empty.
                                                Try
                                                    ' Each slot read has its own Try, so a slot that
                                                    ' cannot be read leaves only that slot Nothing and
                                                    ' the later slots are still tried.
                                                    M_CC_1 = Ary_ListOfCC(0)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    M_CC_2 = Ary_ListOfCC(1)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    M_CC_3 = Ary_ListOfCC(2)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    M_CC_4 = Ary_ListOfCC(3)
                                                Catch ex As Exception

                                                End Try

                                                ' A missing CATEGORY throws at the read below and
                                                ' lands in this catch, so the category is skipped
                                                ' with M_Cnt_CC_2 still 0.
                                                Try
                                                    ' Only above 1 do later categories write relative to
                                                    ' RowCount - M_Cnt_CC_1, the ledger row, so each
                                                    ' slot's first cost centre sits beside the first
                                                    ' category's first one. At 1 the branch below writes
                                                    ' on the current last row, which is still the ledger
                                                    ' row.
                                                    If M_Cnt_CC_1 > 1 Then
                                                        M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText

                                                        ' A cost centre without NAME or AMOUNT ends this
                                                        ' category there. Cost centres already written stay,
                                                        ' and M_Cnt_CC_2 keeps their count.
                                                        Try
                                                            ' Only the first matching slot is used. A category
                                                            ' equal to none of the four writes nothing and
                                                            ' leaves M_Cnt_CC_2 at 0, and two slots with the
                                                            ' same text both resolve to the earlier one.
                                                            If M_NodeStockItem = M_CC_1 Then

                                                                ' Each matching category reads only its own
                                                                ' COSTCENTREALLOCATIONS.LIST children. An empty list
                                                                ' writes nothing and leaves M_Cnt_CC_2 at 0, so
                                                                ' M_Cnt_CC_1 is unchanged and the next category is
                                                                ' placed as if this one were absent.
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    ' NAME and AMOUNT are both read before any write. A
                                                                    ' cost centre missing either is therefore not
                                                                    ' written at all, not even its category cell, and
                                                                    ' the inner catch ends the category there.
                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    ' The first cost centre of a category uses an
                                                                    ' existing row, and each further one appends a row
                                                                    ' before writing.
                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        ' The append comes before the writes, so RowCount
                                                                        ' grows first. With M_CCRowBack2 fixed for the
                                                                        ' category, each append moves the target down
                                                                        ' exactly one row, which spaces the cost centres one
                                                                        ' per row from the ledger row.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim M_CCRowBack2 As Integer = 0
                                                                    ' M_CCRowBack2 is fixed for the whole category while
                                                                    ' RowCount grows with every Rows.Add, so cost centre
                                                                    ' k (counting from 0) lands on row R + k. Example:
                                                                    ' earlier categories used R to R+2 (M_Cnt_CC_1 = 3).
                                                                    ' Here the second cost centre appends R+3 and writes
                                                                    ' on R+1, and R+3 receives no values.
                                                                    M_CCRowBack2 = M_Cnt_CC_1
                                                                    ' Example: ledger row 20, an earlier category with 2
                                                                    ' cost centres on rows 20 and 21, so RowCount 22 and
                                                                    ' M_Cnt_CC_1 2. A slot-1 category with 3 cost
                                                                    ' centres writes the first on 22 - 2 = row 20,
                                                                    ' appends and writes the second on 23 - 2 = row 21,
                                                                    ' then appends and writes the third on 24 - 2 = row
                                                                    ' 22. Row 23, appended last, gets no values.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(8).Value = M_NodeStockItem

                                                                    ' Column 9 holds the cost centre's NAME;
                                                                    ' Optimise_Code5 looks it up to fill column 26, the
                                                                    ' first of its four parent columns.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(9).Value = M_NodeLedName

                                                                    ' Same sign rule as the ledger amount: a minus
                                                                    ' anywhere sends the value to column 10, otherwise
                                                                    ' to column 11. The later slots use 14/15, 18/19 and
                                                                    ' 22/23.
                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            ' After the split only the exact sequence minus,
                                                                            ' sign, space is removed. Example: a second part "
                                                                            ' -60.00", with a minus but no sign, keeps its minus
                                                                            ' in column 10.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            ' Example: "-450.00" goes to column 10 as "450.00".
                                                                            ' Optimise_Code5 cleans only columns 4 and 5, so
                                                                            ' whatever text remains in columns 10 and 11 is what
                                                                            ' the grid shows.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else

                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            ' Unsigned cost-centre amounts are copied into
                                                                            ' column 11 unchanged, commas and any other text
                                                                            ' included.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(11).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    ' After the loop M_Cnt_CC_2 equals the number of
                                                                    ' cost centres written for this category; the
                                                                    ' bookkeeping after the pass turns that into rows
                                                                    ' appended, which is the count minus one.
                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_2 Then

                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    ' A missing AMOUNT here ends the second-slot
                                                                    ' category after NAME was read but before any write,
                                                                    ' so that cost centre leaves no trace in columns 12
                                                                    ' to 15.
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim M_CCRowBack2 As Integer = 0
                                                                    ' Example for the second slot: with M_Cnt_CC_1 4 and
                                                                    ' RowCount 24, the first cost centre writes on row
                                                                    ' 20; the second appends row 24, making RowCount 25,
                                                                    ' and writes on row 21.
                                                                    M_CCRowBack2 = M_Cnt_CC_1
                                                                    ' Second slot of Ary_ListOfCC: columns 12 to 15 on
                                                                    ' row R + k, with the same row arithmetic as the
                                                                    ' first slot above.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(12).Value = M_NodeStockItem

                                                                    ' Column 13 holds the NAME that Optimise_Code5 looks
                                                                    ' up to fill column 27.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(13).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(14).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            ' Example: "-0.50" becomes "0.50" in column 14; a
                                                                            ' value with no minus would go to column 15 as read.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(14).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(15).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(15).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1
                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_3 Then

                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    ' The third slot reads its cost centres the same
                                                                    ' way; a failed read ends this category only, and
                                                                    ' the categories after it are still tried.
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim M_CCRowBack2 As Integer = 0
                                                                    ' Example for the third slot: with M_Cnt_CC_1 2 and
                                                                    ' RowCount 12, a category of one cost centre writes
                                                                    ' on row 10 and appends nothing, so RowCount stays
                                                                    ' 12 and M_Cnt_CC_1 stays 2 + 1 - 1 = 2.
                                                                    M_CCRowBack2 = M_Cnt_CC_1
                                                                    ' Third slot: columns 16 to 19 on row R + k.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(16).Value = M_NodeStockItem

                                                                    ' Column 17's NAME feeds the lookup for column 28 in
                                                                    ' Optimise_Code5.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(17).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(18).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            ' Example: "-1,250.00" becomes "1,250.00" in column
                                                                            ' 18; the comma stays, since no step cleans
                                                                            ' cost-centre columns.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(18).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(19).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(19).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1
                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_4 Then

                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim M_CCRowBack2 As Integer = 0
                                                                    ' Example for the fourth slot: with M_Cnt_CC_1 3 and
                                                                    ' RowCount 8, two cost centres land on rows 5 and 6,
                                                                    ' the second after an append to RowCount 9;
                                                                    ' M_Cnt_CC_1 then becomes 3 + 2 - 1 = 4.
                                                                    M_CCRowBack2 = M_Cnt_CC_1
                                                                    ' Fourth slot: columns 20 to 23 on row R + k.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(20).Value = M_NodeStockItem

                                                                    ' Column 21's NAME feeds the lookup for column 29 in
                                                                    ' Optimise_Code5.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(21).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(22).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(22).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(23).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(23).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            End If

                                                        Catch ex As Exception
                                                        End Try

                                                    Else

                                                        ' With M_Cnt_CC_1 at 0 or 1, every write goes to
                                                        ' the last row. The first cost centre shares that
                                                        ' row with whatever is already there, and each
                                                        ' further one goes on a freshly appended row.
                                                        M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText
                                                        ' This Try holds only the slot tests and their
                                                        ' loops; the CATEGORY read just above sits in the
                                                        ' outer Try, so a missing CATEGORY skips this whole
                                                        ' block and leaves M_Cnt_CC_2 at 0.
                                                        Try
                                                            ' Example: a first category with two cost centres
                                                            ' writes the first on ledger row 20 and, after an
                                                            ' append, the second on row 21; M_Cnt_CC_1 then
                                                            ' becomes 2, and the next category takes the
                                                            ' anchored branch above.
                                                            If M_NodeStockItem = M_CC_1 Then
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        ' The append precedes the writes, so the second and
                                                                        ' later cost centres land on rows that hold nothing
                                                                        ' else: no date, type, number, ledger or amount.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    ' Last-row writes: this is the ledger row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = M_NodeLedName

                                                                    ' Minus sign goes to column 10, otherwise column 11.
                                                                    ' For text with "=", only the part after the first
                                                                    ' "=" is shown.
                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            ' Example: "-300" goes to column 10 as "300", while
                                                                            ' "300" would go to column 11 unchanged.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_2 Then
                                                                ' Reaching this branch means no earlier category of
                                                                ' this entry wrote more than one cost centre, so
                                                                ' this category's first cost centre shares the
                                                                ' ledger row with any slot-1 values already there.
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        ' Each further second-slot cost centre gets a new
                                                                        ' bottom row; columns 12 to 15 of that row are its
                                                                        ' only filled cells.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = M_NodeStockItem
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_3 Then
                                                                ' Example: slot-2 and slot-3 categories with one
                                                                ' cost centre each both write on the ledger row, in
                                                                ' columns 12 to 15 and 16 to 19, and no row is
                                                                ' appended.
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_4 Then
                                                                ' Fourth-slot values use columns 20 to 23 on the
                                                                ' last row, the highest cost-centre group in the
                                                                ' grid.
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            End If

                                                        Catch ex As Exception

                                                        End Try

                                                    End If

                                                Catch ex As Exception

                                                End Try

                                                ' M_Cnt_CC_1 is the number of rows from the ledger
                                                ' row R down to the bottom of the grid, counting R
                                                ' itself, once a category has written something. The
                                                ' first category sets it to its own cost-centre
                                                ' count. Each later category adds its count minus
                                                ' one, which is the number of rows it appended.
                                                ' Example: 3 cost centres in the first category give
                                                ' 3 (rows R to R+2), and 2 in the next give 3 + 2 -
                                                ' 1 = 4.
                                                If M_Cnt_CC_1 = 0 Then
                                                    ' For the first category, one cost centre gives 1
                                                    ' (only the ledger row is used). Zero cost centres,
                                                    ' when CATEGORY matched no slot or could not be
                                                    ' read, leaves it at 0, so the next category is
                                                    ' handled as the first.
                                                    M_Cnt_CC_1 = M_Cnt_CC_2
                                                ElseIf M_Cnt_CC_2 > 0 Then
                                                    ' A category that wrote nothing leaves M_Cnt_CC_2 at
                                                    ' 0 and does not come here, so this value stays.
                                                    M_Cnt_CC_1 = M_Cnt_CC_1 + (M_Cnt_CC_2) - 1
                                                End If

                                                M_Cnt_Rows = M_Cnt_Rows + (4)

                                            Next

                                        End If

                                    ElseIf DB_DisplayResults = "Column-Wise" Then    'Column-Wise
                                        ' Row-Wise and Column-Wise read the same
                                        ' CATEGORYALLOCATIONS.LIST children. Only the layout and
                                        ' the flags differ.
                                        Dim C_NodeLst As XmlNodeList = L_Node_AllLedEnt.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        ' Unlike Row-Wise, Column-Wise never empties the entry's
                                        ' row when it has no categories; it only records a flag,
                                        ' and only when Rb_Monthly_CCVouchers is checked.
                                        Dim M_C_Node_List As Integer = 0
                                        M_C_Node_List = C_NodeLst.Count
                                        ' One flag per all-ledger entry, added before its
                                        ' categories are read: "1" when it has none, "0"
                                        ' otherwise. The block at the top of the next voucher
                                        ' reads these flags.
                                        If Rb_Monthly_CCVouchers.Checked = True Then
                                            ' Only zero versus non-zero matters here; the number
                                            ' of categories does not change the flag.
                                            If M_C_Node_List = 0 Then
                                                ' Example: a voucher whose two all-ledger entries
                                                ' both lack categories adds "1" twice; the list has
                                                ' no "0", so at the next voucher, or after the loop
                                                ' for the last one, all of its rows are emptied.
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                ' A single "0" from any entry keeps the whole
                                                ' voucher, including the rows of its entries flagged
                                                ' "1". A voucher with only LEDGERENTRIES rows adds
                                                ' no flags at all and is never emptied this way.
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        ' M_Cnt_CC_2 is not reset per category, so only the
                                        ' entry's very first cost centre shares the ledger row.
                                        ' Every later one gets a row of its own, including the
                                        ' first of the next category. Example: categories with 2
                                        ' and 3 cost centres use the ledger row plus 4 appended
                                        ' rows.
                                        Dim M_Cnt_CC_2 As Integer = 0
                                        ' With no categories this loop writes nothing and leaves
                                        ' Previous_VoucherType and Previous_VoucherNumber as they
                                        ' were.
                                        For Each C_Node_Lvl As XmlNode In C_NodeLst
                                            M_NodeStockItem = ""
                                            M_NodeLedName = ""
                                            M_NodeAmount_Place = ""

                                            ' Unlike Row-Wise, this read has no Try of its own. A
                                            ' missing CATEGORY, NAME or AMOUNT here throws out to
                                            ' the Try around the all-ledger loop. The remaining
                                            ' entries of this voucher are skipped, and processing
                                            ' resumes at the inventory allocations.
                                            M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText
                                            ' Cost centres of one category keep their document
                                            ' order and follow straight on from the previous
                                            ' category's rows, with no gap and no reuse of rows.
                                            Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                            For Each LC1_Node As XmlNode In LC1_NodeLst

                                                M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                If M_Cnt_CC_2 = 0 Then

                                                Else
                                                    ' Example: ledger row 5 with category A holding 2
                                                    ' cost centres and B holding 1: A's first goes on
                                                    ' row 5, A's second on appended row 6, and B's on
                                                    ' appended row 7, each with its own category text in
                                                    ' column 8.
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If

                                                ' Column-Wise puts every category in columns 8 to 11
                                                ' whatever its place in Ary_ListOfCC; categories are
                                                ' not compared with the configured slots.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = M_NodeStockItem

                                                ' Appended cost-centre rows carry only columns 8 to
                                                ' 11; date, type, number, ledger and amounts stay
                                                ' unset on them, so they read as continuations of
                                                ' the row above.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = M_NodeLedName

                                                ' A minus anywhere goes to column 10 with the signs
                                                ' removed; otherwise the value goes to column 11.
                                                If M_NodeAmount_Place.Contains("-") = True Then
                                                    If M_NodeAmount_Place.Contains("=") = True Then
                                                        Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                    Else
                                                        ' Example: "-12.00" becomes "12.00" in column 10; in
                                                        ' Column-Wise every cost-centre amount uses column
                                                        ' 10 or 11, whatever its category.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                    End If

                                                Else
                                                    If M_NodeAmount_Place.Contains("=") = True Then
                                                        Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_NodeAmount_Place
                                                    End If
                                                End If

                                                M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                            Next

                                            'Assign values to Previous voucher type and number to avoid duplication in case of CC CW in next iteration
                                            Previous_VoucherType = M_NodeVchType
                                            ' Assigned after each category, so with several
                                            ' categories the same voucher type and number are
                                            ' written repeatedly; the values come from the
                                            ' voucher, never from the category.
                                            Previous_VoucherNumber = M_NodeVchNumber

                                        Next

                                    End If

                                End If

                            Else

                                ' Entries after the first get their own row with the voucher
                                ' fields repeated, without narration.
                                Try
                                    ' A later all-ledger entry gets the same ColumnCount reset and
                                    ' a new row of its own; it never shares the header row, even
                                    ' when the first entry's cost centres added rows below it.
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31

                                Catch ex As Exception

                                End Try

                                ' All writes for this entry and its first cost centre go to this
                                ' row.
                                M_DGV_DisplayExt.Rows.Add()

                                ' The voucher fields go onto the row appended just above; by this
                                ' point the first entry's cost-centre rows, if any, sit between
                                ' the header row and this one.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = M_NodeDocVchDate
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = M_NodeVchType

                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = M_NodeVchNumber
                                ' Narration stays on the voucher's first row only.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = M_NodePartyName

                                Dim M_NodeDocLedgerNameX As String = ""
                                Dim M_NodeDocAmount_PlaceX As String = ""

                                Try

                                    M_NodeDocLedgerNameX = L_Node_AllLedEnt.SelectSingleNode("LEDGERNAME").InnerText
                                    ' As for the first entry, a missing AMOUNT keeps the ledger
                                    ' name and leaves "" for column 5, while a missing LEDGERNAME
                                    ' leaves both empty.
                                    M_NodeDocAmount_PlaceX = L_Node_AllLedEnt.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                ' Column 4 for text with a minus sign, column 5 otherwise; the
                                ' part after the first "=" replaces the whole text when present.
                                If M_NodeDocAmount_PlaceX.Contains("-") = True Then
                                    If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                        Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                    End If

                                Else
                                    If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                        Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                    End If

                                End If

                                ' Each later entry reads its own bank allocation; a missing one
                                ' leaves M_TranstType Nothing through the swallowed exception.
                                Dim M_TranstType As String = Nothing

                                Try
                                    M_TranstType = L_Node_AllLedEnt.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText

                                Catch ex As Exception

                                End Try

                                ' Same cost-centre handling as for the first entry, applied to the
                                ' row just appended.
                                If M_Chk_CostCentre1.Checked = True Then
                                    ' Any value other than the two exact strings skips cost
                                    ' centres for this entry.
                                    If DB_DisplayResults = "Row-Wise" Then

                                        ' The row that is emptied or filled below is the one
                                        ' appended for this entry, so the header row and the
                                        ' earlier entries' rows are not touched.
                                        Dim C_NodeLst As XmlNodeList = L_Node_AllLedEnt.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim M_C_Node_List As Integer = 0
                                        M_C_Node_List = C_NodeLst.Count
                                        ' The row just added for this entry is emptied, not
                                        ' removed, so the entry shows as a blank line.
                                        If M_C_Node_List = 0 Then
                                            ' Example: an entry without categories that follows a
                                            ' ledger entry becomes an all-empty row between filled
                                            ' ones; Optimise_Code5's filter keeps it because its
                                            ' cells hold "" rather than Nothing.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(24).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(25).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(26).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(27).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(28).Value = ""
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""

                                        Else

                                            ' Fresh counters per later entry, so the cost-centre
                                            ' bookkeeping always starts from this entry's own row,
                                            ' never from the header row.
                                            Dim M_Cnt_CC_1 As Integer = 0
                                            Dim M_Cnt_CC_2 As Integer = 0
                                            Dim M_Cnt_Rows As Integer = 0

                                            ' Example: categories X with 3 cost centres and Y with
                                            ' 2, both matching slots, put X on rows R to R+2 and Y
                                            ' on rows R and R+1, with one extra appended row R+3
                                            ' left empty.
                                            For Each C_Node_Lvl As XmlNode In C_NodeLst
                                                M_NodeStockItem = ""
                                                M_NodeLedName = ""
                                                M_NodeAmount_Place = ""
                                                ' Per-category count of cost centres written, used
                                                ' after the pass to move M_Cnt_CC_1.
                                                M_Cnt_CC_2 = 0

                                                ' Slot order comes from Ary_ListOfCC and fixes the
                                                ' column group: 8-11, 12-15, 16-19, 20-23.
                                                Dim M_CC_1 As String = Nothing
                                                Dim M_CC_2 As String = Nothing
                                                Dim M_CC_3 As String = Nothing
                                                Dim M_CC_4 As String = Nothing

                                                ' An absent entry or list leaves the slot Nothing,
                                                ' which VB's = treats as "", so an empty CATEGORY
                                                ' matches it.
                                                Try
                                                    M_CC_1 = Ary_ListOfCC(0)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    M_CC_2 = Ary_ListOfCC(1)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    M_CC_3 = Ary_ListOfCC(2)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    M_CC_4 = Ary_ListOfCC(3)
                                                Catch ex As Exception

                                                End Try

                                                ' A missing CATEGORY is caught here and the category
                                                ' is skipped.
                                                Try
                                                    ' Same threshold as in the first-entry branch. Only
                                                    ' above 1 are writes anchored to the ledger row; at
                                                    ' 1 the last row is used.
                                                    If M_Cnt_CC_1 > 1 Then

                                                        ' As in the first-entry branch, this read sits
                                                        ' outside the inner Try, so its failure is caught by
                                                        ' the outer one and the category counts as empty.
                                                        M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText

                                                        ' A missing NAME or AMOUNT stops this category;
                                                        ' earlier cost centres stay written.
                                                        Try
                                                            ' First matching slot wins. A category that matches
                                                            ' no slot writes nothing and contributes 0 to the
                                                            ' row count.
                                                            If M_NodeStockItem = M_CC_1 Then

                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    ' The first cost centre reuses a row, and later ones
                                                                    ' append a row each.
                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        ' Each append grows the grid below all rows written
                                                                        ' so far, while the write position stays tied to
                                                                        ' this entry's ledger row through the fixed
                                                                        ' M_CCRowBack2.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim M_CCRowBack2 As Integer = 0
                                                                    ' Fixed per category while RowCount grows, so cost
                                                                    ' centre k lands on the ledger row + k. Each append
                                                                    ' after the first adds a bottom row that these
                                                                    ' writes do not reach when earlier categories
                                                                    ' already used more rows.
                                                                    M_CCRowBack2 = M_Cnt_CC_1
                                                                    ' Example: M_Cnt_CC_1 3 with RowCount 13 puts the
                                                                    ' first slot-1 cost centre on row 10 and the second,
                                                                    ' after an append to RowCount 14, on row 11.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(8).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(9).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            ' Example: "-5" writes "5" to column 10 of the
                                                                            ' anchored row, not of the last row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else

                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(11).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_2 Then
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim M_CCRowBack2 As Integer = 0
                                                                    ' Example: a slot-2 category of one cost centre with
                                                                    ' M_Cnt_CC_1 5 and RowCount 30 writes on row 25 and
                                                                    ' appends nothing.
                                                                    M_CCRowBack2 = M_Cnt_CC_1
                                                                    ' Second slot, columns 12 to 15, anchored to the
                                                                    ' ledger row as above.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(12).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(13).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(14).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(14).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(15).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(15).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_3 Then
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim M_CCRowBack2 As Integer = 0
                                                                    ' Example: with M_Cnt_CC_1 2 and RowCount 7, three
                                                                    ' third-slot cost centres land on rows 5, 6 and 7,
                                                                    ' after appends to RowCount 8 and then 9.
                                                                    M_CCRowBack2 = M_Cnt_CC_1
                                                                    ' Third slot, columns 16 to 19, anchored to the
                                                                    ' ledger row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(16).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(17).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(18).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(18).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(19).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(19).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_4 Then
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim M_CCRowBack2 As Integer = 0
                                                                    ' Fourth-slot cost centres follow the same offsets;
                                                                    ' with M_Cnt_CC_1 6 and RowCount 16 the first lands
                                                                    ' on row 10.
                                                                    M_CCRowBack2 = M_Cnt_CC_1
                                                                    ' Fourth slot, columns 20 to 23, anchored to the
                                                                    ' ledger row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(20).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(21).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(22).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(22).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(23).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(23).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            End If

                                                        Catch ex As Exception
                                                        End Try

                                                    Else

                                                        ' Below the threshold every write targets the
                                                        ' current last row.
                                                        M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText

                                                        Try
                                                            ' Slot 1 is tested first here too. With M_Cnt_CC_1
                                                            ' at 1, the single earlier cost centre already sits
                                                            ' on the ledger row, so this category's first cost
                                                            ' centre goes on that same row, overwriting it only
                                                            ' when both categories use the same slot.
                                                            If M_NodeStockItem = M_CC_1 Then
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        ' Example: a second cost centre in this branch
                                                                        ' appends row R+1 and writes there, so after two
                                                                        ' cost centres M_Cnt_CC_1 becomes 2 and later
                                                                        ' categories are anchored.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    ' The first category of the entry writes its first
                                                                    ' cost centre on the ledger row itself.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_2 Then
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = M_NodeStockItem
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_3 Then
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            ElseIf M_NodeStockItem = M_CC_4 Then
                                                                Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                    M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                    M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                    If M_Cnt_CC_2 = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = M_NodeStockItem

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = M_NodeLedName

                                                                    If M_NodeAmount_Place.Contains("-") = True Then
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = M_NodeAmount_Place.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If M_NodeAmount_Place.Contains("=") = True Then
                                                                            Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = M_NodeAmount_Place
                                                                        End If

                                                                    End If

                                                                    M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                Next

                                                            End If

                                                        Catch ex As Exception

                                                        End Try

                                                    End If

                                                Catch ex As Exception

                                                End Try

                                                ' Same bookkeeping as in the first-entry branch: the
                                                ' distance from the ledger row to the bottom of the
                                                ' grid, counting the ledger row. Example: 2 cost
                                                ' centres then 3 give 2, then 2 + 3 - 1 = 4.
                                                If M_Cnt_CC_1 = 0 Then
                                                    ' Stays 0 while no category has written anything, so
                                                    ' a leading unmatched category does not shift later
                                                    ' ones.
                                                    M_Cnt_CC_1 = M_Cnt_CC_2
                                                ElseIf M_Cnt_CC_2 > 0 Then
                                                    ' Each category adds the rows it appended, which is
                                                    ' its cost-centre count minus one. A category that
                                                    ' wrote nothing leaves it as it was.
                                                    M_Cnt_CC_1 = M_Cnt_CC_1 + (M_Cnt_CC_2) - 1
                                                End If

                                                M_Cnt_Rows = M_Cnt_Rows + (4)

                                            Next

                                        End If

                                    ElseIf DB_DisplayResults = "Column-Wise" Then    'Column-Wise

                                        ' Row-Wise and Column-Wise are exclusive: an entry is
                                        ' handled by one of them, or by neither when
                                        ' DB_DisplayResults holds any other text, in which case
                                        ' only its ledger row is shown.
                                        Dim C_NodeLst As XmlNodeList = L_Node_AllLedEnt.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim M_C_Node_List As Integer = 0
                                        M_C_Node_List = C_NodeLst.Count
                                        ' One flag per all-ledger entry, read by the emptying
                                        ' block at the start of the next voucher.
                                        If Rb_Monthly_CCVouchers.Checked = True Then
                                            ' Flags from later entries join those of earlier
                                            ' entries in the same list, which is cleared only once
                                            ' per voucher, so the decision covers every all-ledger
                                            ' entry of the voucher.
                                            If M_C_Node_List = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        ' Not reset between categories: only the first cost centre
                                        ' of the whole entry reuses the ledger row, and all others
                                        ' append a row. Example: 1 and 2 cost centres use the
                                        ' ledger row plus 2 rows.
                                        Dim M_Cnt_CC_2 As Integer = 0
                                        ' No categories means no writes here and no change to
                                        ' Previous_VoucherType or Previous_VoucherNumber.
                                        For Each C_Node_Lvl As XmlNode In C_NodeLst
                                            M_NodeStockItem = ""
                                            M_NodeLedName = ""
                                            M_NodeAmount_Place = ""

                                            ' A missing CATEGORY, NAME or AMOUNT throws past this
                                            ' loop to the all-ledger Try. The voucher's remaining
                                            ' all-ledger entries are dropped, and the inventory
                                            ' allocations still run.
                                            M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText
                                            Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                            For Each LC1_Node As XmlNode In LC1_NodeLst

                                                M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                If M_Cnt_CC_2 = 0 Then

                                                Else
                                                    ' Appended rows follow the last row of the whole
                                                    ' grid, so this entry's cost-centre rows sit below
                                                    ' all earlier rows of the voucher. Example: a second
                                                    ' entry on row 9 with three cost centres uses rows
                                                    ' 9, 10 and 11.
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If

                                                ' Every category goes to columns 8 to 11 in
                                                ' Column-Wise, in document order.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = M_NodeStockItem

                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = M_NodeLedName

                                                If M_NodeAmount_Place.Contains("-") = True Then
                                                    If M_NodeAmount_Place.Contains("=") = True Then
                                                        Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                    End If

                                                Else
                                                    If M_NodeAmount_Place.Contains("=") = True Then
                                                        Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_NodeAmount_Place
                                                    End If
                                                End If

                                                M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                            Next

                                            'Assign values to Previous voucher type and number to avoid duplication in case of CC CW in next iteration
                                            Previous_VoucherType = M_NodeVchType
                                            Previous_VoucherNumber = M_NodeVchNumber

                                        Next

                                    End If

                                End If

                            End If
                            ' Counted after any cost-centre rows, so the next entry always appends
                            ' a fresh row below them.
                            M_Cnt = M_Cnt + 1
                        Next

                    Catch ex As Exception

                    End Try
                    ' Allocations from all inventory entries come back as one list in document
                    ' order. They give ledger and amount only, with no cost centres, and are
                    ' listed after the voucher's ledger entries.
                    Try
                        'Getting data from All Inventory entries which are intermediate result due to different format in tally (xml structure) when cost centres attached to inventory LEDGERHEADINGS
                        Dim M_NodeLst_InvntryAllocation As XmlNodeList = T_node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                        ' An empty list adds nothing. A missing LEDGERNAME or AMOUNT leaves that
                        ' cell empty, and the row is still added and counted.
                        For Each L_Node_Invntry_Alloc As XmlNode In M_NodeLst_InvntryAllocation

                            ' True only when the voucher had no ledger or all-ledger entries; the
                            ' first allocation then fills the header row.
                            If M_Cnt = 0 Then

                                ' Declared per allocation; a read failure leaves "", so the header
                                ' row still gets an empty ledger cell and "" in column 5.
                                Dim M_NodeDocLedgerNameX As String = ""
                                Dim M_NodeDocAmount_PlaceX As String = ""

                                Try

                                    ' LEDGERNAME and AMOUNT are taken from the
                                    ' ACCOUNTINGALLOCATIONS.LIST node itself, not from its parent
                                    ' inventory entry.
                                    M_NodeDocLedgerNameX = L_Node_Invntry_Alloc.SelectSingleNode("LEDGERNAME").InnerText
                                    M_NodeDocAmount_PlaceX = L_Node_Invntry_Alloc.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                ' With M_Cnt at 0 this writes on the header row, so the first
                                ' allocation's ledger sits beside the voucher's narration.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                ' Allocation amounts follow the ledger rule: a minus anywhere goes
                                ' to column 4, otherwise column 5.
                                If M_NodeDocAmount_PlaceX.Contains("-") = True Then
                                    If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                        Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                    End If

                                Else
                                    If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                        Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                    End If

                                End If

                            Else

                                ' An allocation after the first entry gets a new row with the
                                ' voucher fields repeated.
                                Try
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31

                                Catch ex As Exception

                                End Try

                                ' This becomes the last row, which all following writes use.
                                M_DGV_DisplayExt.Rows.Add()

                                ' Allocation rows repeat the voucher fields like other later rows,
                                ' so a voucher with only inventory allocations still shows its
                                ' date and number on every row.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = M_NodeDocVchDate
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = M_NodeVchType

                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = M_NodeVchNumber
                                ' No narration on allocation rows after the first.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = M_NodePartyName

                                Dim M_NodeDocLedgerNameX As String = ""
                                Dim M_NodeDocAmount_PlaceX As String = ""

                                Try

                                    M_NodeDocLedgerNameX = L_Node_Invntry_Alloc.SelectSingleNode("LEDGERNAME").InnerText
                                    M_NodeDocAmount_PlaceX = L_Node_Invntry_Alloc.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                ' Same split: a minus sign goes to column 4, anything else to
                                ' column 5.
                                If M_NodeDocAmount_PlaceX.Contains("-") = True Then
                                    If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                        Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                    End If

                                Else
                                    If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                        Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                    End If

                                End If

                            End If
                            ' Counted per allocation, so each later one appends its own row.
                            M_Cnt = M_Cnt + 1
                        Next

                    Catch ex As Exception

                    End Try

                Next
                ' The last voucher has no following voucher to run the check above, so
                ' it is checked here.
                If Ary_TransWithoutCC_Month.Count > 0 AndAlso Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' Runs from the last voucher's header row to the bottom, covering every row it
                    ' appended, cost-centre rows included. Example: header at row 40 and RowCount
                    ' 44 empties rows 40 to 43.
                    For r = Prev_FirstRow To M_DGV_DisplayExt.RowCount - 1
                        ' Columns 0 to 29 match the emptying at the top of the loop, so the last
                        ' voucher ends in the same state an earlier voucher would.
                        For c = 0 To 29
                            M_DGV_DisplayExt.Rows(r).Cells(c).Value = ""
                        Next
                    Next
                End If

            Catch ex As Exception

            End Try

        ElseIf M_Rb_Ext_Select.Checked = True Then

            ' This path strips Chr(5) on its own; only one of the two paths runs per call, so the
            ' replacement happens once per call.
            Try
                ' Chr(5) is not allowed in XML 1.0 and would make the direct parse fail.
                responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")

            Catch ex As Exception

            End Try

            ' An exception not caught inside ends the listing, and rows already added stay.
            Try

                ' A fresh document per call, as in the All path; the voucher-type filter below
                ' works on the parsed nodes, not on the raw text.
                Dim xmlDoc As New XmlDocument
                Try

                    ' Only if this parse fails is test_Db.XML under pfFolderPath loaded instead. A
                    ' failure there ends the method through the outer catch.
                    xmlDoc.Load(New IO.StringReader(responseFromTallyServer))

                Catch ex As Exception

                    'REMOVE special characters from the string and save to make new XML file
                    GetNewXMLFile(responseFromTallyServer)

                    'Load new XML file
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' Absolute path from the document root; other VOUCHER elements are not read.
                Dim nodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' As in the other branch, each voucher first handles the flags of the one before
                ' it. This happens before the voucher-type filter, so it runs even when the
                ' current voucher is not listed.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Every voucher is visited, including those whose type is not checked, because the
                ' check on the previous voucher's flags runs at the top of each pass whatever the
                ' current voucher's type.
                For Each T_node As XmlNode In nodeList

                    'Rows added for past vouchers which does not have cost centres
                    Try
                        ' Flags are those left by the previous voucher, from Column-Wise with
                        ' Rb_Monthly_CCVouchers. All "1", meaning no entry had categories, empties
                        ' all its rows; an empty list changes nothing.
                        If Ary_TransWithoutCC_Month.Contains("0") Then

                        Else

                            ' Prev_FirstRow is set before the checked-item loop, so this count
                            ' covers all listings of the previous voucher, one per matching
                            ' checked item.
                            Dim M_Counter As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)

                            ' Row RowCount - 1 up to row RowCount - Count. A count larger than the
                            ' grid throws on the negative index, and the catch below ends the
                            ' emptying early.
                            For M_Counter_Ctrl As Integer = 1 To M_Counter

                                ' Columns 0 to 29 cover every cell this method writes.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(0).Value = ""
                                ' Example: a previous voucher listed twice with 2 rows each gives
                                ' RowCount - Prev_FirstRow = 4, so all four rows are emptied, both
                                ' listings alike.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(6).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(7).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(8).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(9).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(10).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(11).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(12).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(13).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(14).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(15).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(16).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(17).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(18).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(19).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(20).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(21).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(22).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(23).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(28).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_Counter_Ctrl).Cells(29).Value = ""
                            Next

                        End If
                    Catch ex As Exception

                    End Try

                    ' Same per-voucher reset as the All path; here the values also feed every
                    ' listing made for a matching checked item, so each listing shows identical
                    ' header fields.
                    Dim M_NodeVchDate As String = ""
                    Dim M_NodeVchType As String = ""
                    Dim M_NodeVchNumber As String = ""
                    Dim M_NodePartyName As String = ""
                    Dim M_NodeStockItem As String = Nothing
                    Dim M_NodeLedName As String = Nothing
                    Dim M_NodeAmount_Place As String = Nothing
                    Dim M_NodeDocVchDate As String = Nothing
                    Dim M_NodeDocVchType As String = Nothing
                    Dim M_NodeDocVchNumber As String = Nothing
                    Dim M_NodeDocLedgerName As String = Nothing
                    Dim M_NodeDocAmount_Place As String = Nothing
                    Dim M_NodeNarration As String = Nothing
                    Dim M_NodeIsOptional As String = "NO"

                    'Clear arraylist which will hold months where CC not mentioned
                    Ary_TransWithoutCC_Month.Clear()

                    ' Shared Try: a missing DATE leaves type and number empty, so the type filter
                    ' below cannot match.
                    Try
                        M_NodeVchDate = T_node.SelectSingleNode("DATE").InnerText
                        ' VOUCHERTYPENAME both filters the voucher and is shown in column 2; the
                        ' filter below compares it with checked items through LCase, while the
                        ' Attendance test uses =.
                        M_NodeVchType = T_node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' Attendance vouchers are skipped before the type filter, after the
                            ' flags were cleared.
                            If M_NodeVchType = "Attendance" Then
                                ' Skipped before Prev_FirstRow is updated; the flags were already
                                ' cleared, so the next voucher's check finds an empty list and
                                ' empties nothing.
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try

                        M_NodeVchNumber = T_node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        ' Read last; if ISOPTIONAL is missing the number keeps no prefix.
                        M_NodeIsOptional = T_node.SelectSingleNode("ISOPTIONAL").InnerText
                        ' Ignores case; "12" becomes "(Optional)12".
                        If LCase(M_NodeIsOptional) = LCase("Yes") Then
                            ' The prefix is added before any listing, so each listing of an
                            ' optional voucher shows "(Optional)" in column 3, while the type
                            ' filter still sees the plain type.
                            M_NodeVchNumber = "(Optional)" & M_NodeVchNumber
                        End If

                    Catch ex As Exception

                    End Try

                    ' A missing PARTYNAME leaves "".
                    Try
                        M_NodePartyName = T_node.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try

                    ' A missing NARRATION leaves Nothing, shown empty.
                    Try
                        M_NodeNarration = T_node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    'Convert date into readable format
                    Try
                        '20230422
                        If M_NodeVchDate IsNot Nothing AndAlso M_NodeVchDate.Length >= 8 Then
                            ' Culture-dependent parse whose value is replaced on the next line; it
                            ' only routes invalid or culture-mismatched dates to the catch.
                            ' Example: "20230422" gives "22/04/2023".
                            M_NodeDocVchDate = CDate(M_NodeVchDate.Substring(6, 2) & "/" & M_NodeVchDate.Substring(4, 2) & "/" & M_NodeVchDate.Substring(0, 4))

                            ' Example: "20230422" gives "22 " & getMonthName("04") & " 2023",
                            ' whatever the culture.
                            M_NodeDocVchDate = M_NodeVchDate.Substring(6, 2) & " " & getMonthName(M_NodeVchDate.Substring(4, 2)) & " " & M_NodeVchDate.Substring(0, 4)

                        End If

                    Catch ex As Exception

                        ' Builds the same text as the line above when CDate fails. A DATE under 8
                        ' characters, or a missing DATE, never reaches here.
                        M_NodeDocVchDate = M_NodeVchDate.Substring(6, 2) & " " & getMonthName(M_NodeVchDate.Substring(4, 2)) & " " & M_NodeVchDate.Substring(0, 4)
                    End Try

                    'Check extraction of which voucher type is TRUE in excel
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' CheckedItems.Count - 1 is -1 when nothing is checked, so the loop body never
                    ' runs and no voucher is listed, while the flag check and the Prev_FirstRow
                    ' update still happen for every voucher.
                    For M_Chk_Extract_VchType As Integer = 0 To M_Chk_Ext_VchType.CheckedItems.Count - 1

                        ' A voucher is listed once for each checked item that equals its type,
                        ' ignoring case, and that SelectedVoucher2 contains. A type equal to
                        ' "payroll" in any case is never listed. And evaluates all three tests
                        ' rather than stopping at the first false one. Duplicate checked text
                        ' would list the voucher twice.
                        If SelectedVoucher2.Contains(M_Chk_Ext_VchType.CheckedItems(M_Chk_Extract_VchType).ToString) And LCase(M_NodeVchType) = LCase(M_Chk_Ext_VchType.CheckedItems(M_Chk_Extract_VchType).ToString) And LCase(M_NodeVchType) <> LCase("payroll") Then

                            Try
                                M_DGV_DisplayExt.Refresh()
                                ' Swallowed when the grid is data-bound; at least 30 columns are
                                ' needed for the writes below.
                                M_DGV_DisplayExt.ColumnCount = 31

                            Catch ex As Exception

                            End Try

                            ' Added only for a matching voucher type; vouchers not selected add no
                            ' rows at all.
                            M_DGV_DisplayExt.Rows.Add()

                            ' Each matching checked item adds its own header row, so a voucher
                            ' matched twice has two header rows with identical date, type, number,
                            ' party and narration.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = M_NodeDocVchDate
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = M_NodeVchType

                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = M_NodeVchNumber
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = M_NodePartyName
                            ' Narration appears only on this first row of the listing.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = M_NodeNarration

                            ' Direct LEDGERENTRIES.LIST children only, in document order.
                            Dim M_NodeLst As XmlNodeList = T_node.SelectNodes("LEDGERENTRIES.LIST")

                            ' M_Cnt restarts for each checked item that matches, so each listing
                            ' of the voucher has its own header row.
                            Dim M_Cnt As Integer = 0

                            ' LEDGERENTRIES are walked again for every listing, so a repeated
                            ' listing repeats every entry row too.
                            For Each L_Node As XmlNode In M_NodeLst

                                ' The first entry of this listing fills the header row added
                                ' above.
                                If M_Cnt = 0 Then

                                    Dim M_NodeLedNameX As String = ""
                                    Dim M_NodeAmt_PlaceX As String = ""

                                    Try
                                        M_NodeLedNameX = L_Node.SelectSingleNode("LEDGERNAME").InnerText
                                        M_NodeAmt_PlaceX = L_Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' The listing's header row receives the first entry's ledger,
                                    ' so the ledger shows beside the narration.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeLedNameX
                                    ' A minus anywhere goes to column 4 with the signs removed;
                                    ' otherwise the value goes to column 5.
                                    If M_NodeAmt_PlaceX.Contains("-") = True Then
                                        If M_NodeAmt_PlaceX.Contains("=") = True Then
                                            Dim M_Amt_Place() As String = M_NodeAmt_PlaceX.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amt_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                        Else
                                            ' Example: "5.00-" has a trailing hyphen, still counts
                                            ' as a minus amount and becomes "5.00" in column 4.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeAmt_PlaceX.Replace("-", "")
                                        End If

                                    Else
                                        If M_NodeAmt_PlaceX.Contains("=") = True Then
                                            Dim M_Amount_Place() As String = M_NodeAmt_PlaceX.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeAmt_PlaceX
                                        End If

                                    End If

                                Else

                                    ' Later entries of this listing get their own row.
                                    Try
                                        M_DGV_DisplayExt.Refresh()
                                        M_DGV_DisplayExt.ColumnCount = 31

                                    Catch ex As Exception

                                    End Try

                                    ' Subsequent writes target this row as RowCount - 1.
                                    M_DGV_DisplayExt.Rows.Add()

                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = M_NodeDocVchDate
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = M_NodeVchType

                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = M_NodeVchNumber
                                    ' Narration only appears on the listing's first row.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = M_NodePartyName

                                    Dim M_NodeDocLedgerNameX As String = ""
                                    Dim M_NodeDocAmount_PlaceX As String = ""

                                    Try
                                        M_NodeDocLedgerNameX = L_Node.SelectSingleNode("LEDGERNAME").InnerText
                                        M_NodeDocAmount_PlaceX = L_Node.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                    ' Same sign rule for later entries: column 4 or column 5.
                                    If M_NodeDocAmount_PlaceX.Contains("-") = True Then

                                        If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                            Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                        End If

                                    Else
                                        If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                            Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                        End If

                                    End If

                                End If
                                ' Counted whether or not the reads succeeded.
                                M_Cnt = M_Cnt + 1
                            Next

                            ' An uncaught error here drops the voucher's remaining all-ledger
                            ' entries; the inventory block still runs.
                            Try
                                ' All-ledger entries are read fresh for each listing, so cost
                                ' centres also repeat when a voucher is listed more than once.
                                Dim M_NodeLst_AllLedEnt As XmlNodeList = T_node.SelectNodes("ALLLEDGERENTRIES.LIST")

                                ' Processed in document order; cost centres are handled only for
                                ' these entries.
                                For Each L_Node_AllLedEnt As XmlNode In M_NodeLst_AllLedEnt

                                    ' True only when LEDGERENTRIES.LIST was empty for this
                                    ' voucher.
                                    If M_Cnt = 0 Then

                                        Dim M_NodeDocLedgerNameX As String = ""
                                        Dim M_NodeDocAmount_PlaceX As String = ""

                                        Try

                                            M_NodeDocLedgerNameX = L_Node_AllLedEnt.SelectSingleNode("LEDGERNAME").InnerText
                                            M_NodeDocAmount_PlaceX = L_Node_AllLedEnt.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        ' Written to the listing's header row only when no
                                        ' LEDGERENTRIES.LIST child exists, because M_Cnt counts
                                        ' those first.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                        ' A minus sign goes to column 4, otherwise column 5; only
                                        ' the text after the first "=" is kept.
                                        If M_NodeDocAmount_PlaceX.Contains("-") = True Then
                                            If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                                Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                            End If

                                        Else
                                            If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                                Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                            End If

                                        End If

                                        Dim M_TranstType As String = Nothing

                                        Try
                                            M_TranstType = L_Node_AllLedEnt.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText

                                        Catch ex As Exception

                                        End Try

                                        ' Cost centres come only from all-ledger entries.
                                        If M_Chk_CostCentre1.Checked = True Then
                                            ' Matched exactly against "Row-Wise" and
                                            ' "Column-Wise".
                                            If DB_DisplayResults = "Row-Wise" Then

                                                Dim C_NodeLst As XmlNodeList = L_Node_AllLedEnt.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim M_C_Node_List As Integer = 0
                                                M_C_Node_List = C_NodeLst.Count
                                                ' A row with no categories is blanked in place,
                                                ' including the header fields when it is the
                                                ' voucher's first row.
                                                If M_C_Node_List = 0 Then
                                                    ' Example: a voucher with no LEDGERENTRIES whose
                                                    ' only all-ledger entry has no categories ends with
                                                    ' its header row completely empty, narration
                                                    ' included; its inventory allocations still get rows
                                                    ' of their own below it.
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(24).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(25).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(26).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(27).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(28).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""

                                                Else

                                                    ' Fresh counters per entry, as in the All path; rows
                                                    ' of earlier entries and earlier listings are never
                                                    ' revisited.
                                                    Dim M_Cnt_CC_1 As Integer = 0
                                                    Dim M_Cnt_CC_2 As Integer = 0
                                                    Dim M_Cnt_Rows As Integer = 0

                                                    For Each C_Node_Lvl As XmlNode In C_NodeLst
                                                        M_NodeStockItem = ""
                                                        M_NodeLedName = ""
                                                        M_NodeAmount_Place = ""
                                                        ' Reset per category, while M_Cnt_CC_1 carries
                                                        ' across categories.
                                                        M_Cnt_CC_2 = 0

                                                        ' Slot order from Ary_ListOfCC decides the column
                                                        ' group of each category.
                                                        Dim M_CC_1 As String = Nothing
                                                        Dim M_CC_2 As String = Nothing
                                                        Dim M_CC_3 As String = Nothing
                                                        Dim M_CC_4 As String = Nothing

                                                        ' A missing entry leaves Nothing, and VB's = matches
                                                        ' Nothing with an empty CATEGORY text.
                                                        Try
                                                            M_CC_1 = Ary_ListOfCC(0)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            M_CC_2 = Ary_ListOfCC(1)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            M_CC_3 = Ary_ListOfCC(2)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            M_CC_4 = Ary_ListOfCC(3)
                                                        Catch ex As Exception

                                                        End Try

                                                        ' A missing CATEGORY is caught here, leaving
                                                        ' M_Cnt_CC_2 at 0.
                                                        Try
                                                            ' Above 1, writes are anchored to the ledger row
                                                            ' through RowCount - M_Cnt_CC_1. At 1 the last row
                                                            ' is used.
                                                            If M_Cnt_CC_1 > 1 Then
                                                                M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText

                                                                ' A missing NAME or AMOUNT ends this category early.
                                                                Try
                                                                    ' Only the first equal slot is used; an unmatched
                                                                    ' category writes nothing.
                                                                    If M_NodeStockItem = M_CC_1 Then

                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            ' The first cost centre shares a row, and each
                                                                            ' further one appends a row.
                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim M_CCRowBack2 As Integer = 0
                                                                            ' Stays the same for the whole category while rows
                                                                            ' are appended, giving the ledger row + k for cost
                                                                            ' centre k.
                                                                            M_CCRowBack2 = M_Cnt_CC_1
                                                                            ' Example: ledger row 30, an earlier category with 2
                                                                            ' cost centres, RowCount 32: a three-cost-centre
                                                                            ' slot-1 category writes on rows 30, 31 and 32,
                                                                            ' while appended row 33 gets no values.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(8).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(9).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else

                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(11).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_2 Then

                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim M_CCRowBack2 As Integer = 0
                                                                            M_CCRowBack2 = M_Cnt_CC_1
                                                                            ' Second slot, columns 12 to 15.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(12).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(13).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(14).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(14).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(15).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(15).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1
                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_3 Then

                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim M_CCRowBack2 As Integer = 0
                                                                            M_CCRowBack2 = M_Cnt_CC_1
                                                                            ' Third slot, columns 16 to 19.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(16).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(17).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(18).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(18).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(19).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(19).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1
                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_4 Then

                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim M_CCRowBack2 As Integer = 0
                                                                            M_CCRowBack2 = M_Cnt_CC_1
                                                                            ' Fourth slot, columns 20 to 23.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(20).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(21).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(22).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(22).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(23).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(23).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    End If

                                                                Catch ex As Exception
                                                                End Try

                                                            Else

                                                                ' Below the threshold, writes go to the last row;
                                                                ' each further cost centre appends a row first.
                                                                M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If M_NodeStockItem = M_CC_1 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                ' Example: one cost centre writes only on the ledger
                                                                                ' row; M_Cnt_CC_1 becomes 1 and the next category
                                                                                ' still writes on that same last row.
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            ' For the first writing category the last row is the
                                                                            ' ledger row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_2 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = M_NodeStockItem
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_3 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_4 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    End If

                                                                Catch ex As Exception

                                                                End Try

                                                            End If

                                                        Catch ex As Exception

                                                        End Try

                                                        ' Distance in rows from the ledger row to the
                                                        ' bottom, counting the ledger row. Example: 3 then 2
                                                        ' cost centres give 3, then 4.
                                                        If M_Cnt_CC_1 = 0 Then
                                                            M_Cnt_CC_1 = M_Cnt_CC_2
                                                        ElseIf M_Cnt_CC_2 > 0 Then
                                                            ' An empty or unmatched category does not come here
                                                            ' and leaves the value as it was.
                                                            M_Cnt_CC_1 = M_Cnt_CC_1 + (M_Cnt_CC_2) - 1
                                                        End If

                                                        M_Cnt_Rows = M_Cnt_Rows + (4)

                                                    Next

                                                End If

                                            ElseIf DB_DisplayResults = "Column-Wise" Then    'Column-Wise
                                                Dim C_NodeLst As XmlNodeList = L_Node_AllLedEnt.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim M_C_Node_List As Integer = 0
                                                M_C_Node_List = C_NodeLst.Count
                                                ' Flags accumulate for every checked item that lists
                                                ' this voucher, because the list is cleared only
                                                ' once per voucher.
                                                If Rb_Monthly_CCVouchers.Checked = True Then
                                                    ' Example: a voucher listed for two checked items,
                                                    ' with one category-less entry, adds "1" twice; the
                                                    ' list still has no "0", so the next voucher's check
                                                    ' empties both listings.
                                                    If M_C_Node_List = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If

                                                ' Counts across all categories of the entry. Only
                                                ' the first cost centre overall shares the ledger
                                                ' row.
                                                Dim M_Cnt_CC_2 As Integer = 0
                                                For Each C_Node_Lvl As XmlNode In C_NodeLst
                                                    M_NodeStockItem = ""
                                                    M_NodeLedName = ""
                                                    M_NodeAmount_Place = ""

                                                    ' No local Try: a missing element ends this
                                                    ' voucher's all-ledger loop, though rows written so
                                                    ' far stay.
                                                    M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText
                                                    Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                    For Each LC1_Node As XmlNode In LC1_NodeLst

                                                        M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                        M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                        If M_Cnt_CC_2 = 0 Then

                                                        Else
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If

                                                        ' Columns 8 to 11 for every category, regardless of
                                                        ' Ary_ListOfCC.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = M_NodeStockItem

                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = M_NodeLedName

                                                        If M_NodeAmount_Place.Contains("-") = True Then
                                                            If M_NodeAmount_Place.Contains("=") = True Then
                                                                Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                            End If

                                                        Else
                                                            If M_NodeAmount_Place.Contains("=") = True Then
                                                                Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_NodeAmount_Place
                                                            End If
                                                        End If

                                                        M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                    Next

                                                    'Assign values to Previous voucher type and number to avoid duplication in case of CC CW in next iteration
                                                    Previous_VoucherType = M_NodeVchType
                                                    Previous_VoucherNumber = M_NodeVchNumber

                                                Next

                                            End If

                                        End If

                                    Else

                                        ' An all-ledger entry after the first gets its own row.
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31

                                        Catch ex As Exception

                                        End Try

                                        ' This row receives the ledger, amount and first cost
                                        ' centre.
                                        M_DGV_DisplayExt.Rows.Add()

                                        ' This appended row is the later entry's own row; its cost
                                        ' centres, if any, start on it.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = M_NodeDocVchDate
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = M_NodeVchType

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = M_NodeVchNumber
                                        ' Narration is left on the first row only.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = M_NodePartyName

                                        Dim M_NodeDocLedgerNameX As String = ""
                                        Dim M_NodeDocAmount_PlaceX As String = ""

                                        Try

                                            M_NodeDocLedgerNameX = L_Node_AllLedEnt.SelectSingleNode("LEDGERNAME").InnerText
                                            M_NodeDocAmount_PlaceX = L_Node_AllLedEnt.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                        ' Column 4 for text with a minus sign, column 5 otherwise.
                                        If M_NodeDocAmount_PlaceX.Contains("-") = True Then
                                            If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                                Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                            End If

                                        Else
                                            If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                                Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                            End If

                                        End If

                                        Dim M_TranstType As String = Nothing

                                        Try
                                            M_TranstType = L_Node_AllLedEnt.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText

                                        Catch ex As Exception

                                        End Try

                                        ' Same cost-centre rules as for the first entry, on the
                                        ' appended row.
                                        If M_Chk_CostCentre1.Checked = True Then
                                            ' DB_DisplayResults is tested again for each later
                                            ' entry, but nothing in this method changes it, so all
                                            ' entries of one call use the same layout.
                                            If DB_DisplayResults = "Row-Wise" Then

                                                Dim C_NodeLst As XmlNodeList = L_Node_AllLedEnt.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim M_C_Node_List As Integer = 0
                                                M_C_Node_List = C_NodeLst.Count
                                                ' Blanked in place; the row count is unchanged.
                                                If M_C_Node_List = 0 Then
                                                    ' Only the row appended for this entry is emptied;
                                                    ' cost-centre rows of earlier entries above it keep
                                                    ' their values.
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(24).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(25).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(26).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(27).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(28).Value = ""
                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""

                                                Else

                                                    Dim M_Cnt_CC_1 As Integer = 0
                                                    Dim M_Cnt_CC_2 As Integer = 0
                                                    Dim M_Cnt_Rows As Integer = 0

                                                    For Each C_Node_Lvl As XmlNode In C_NodeLst
                                                        M_NodeStockItem = ""
                                                        M_NodeLedName = ""
                                                        M_NodeAmount_Place = ""
                                                        ' Reset for each category; only M_Cnt_CC_1 spans
                                                        ' categories.
                                                        M_Cnt_CC_2 = 0

                                                        ' The column group follows the position in
                                                        ' Ary_ListOfCC.
                                                        Dim M_CC_1 As String = Nothing
                                                        Dim M_CC_2 As String = Nothing
                                                        Dim M_CC_3 As String = Nothing
                                                        Dim M_CC_4 As String = Nothing

                                                        ' A missing slot stays Nothing, equal under VB's =
                                                        ' to an empty CATEGORY text.
                                                        Try
                                                            M_CC_1 = Ary_ListOfCC(0)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            M_CC_2 = Ary_ListOfCC(1)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            M_CC_3 = Ary_ListOfCC(2)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            M_CC_4 = Ary_ListOfCC(3)
                                                        Catch ex As Exception

                                                        End Try

                                                        ' A missing CATEGORY is caught and the category
                                                        ' skipped.
                                                        Try
                                                            ' Only above 1 are writes anchored to the ledger
                                                            ' row; with 1 the branch below uses the last row.
                                                            If M_Cnt_CC_1 > 1 Then

                                                                M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText

                                                                ' A missing NAME or AMOUNT stops the rest of this
                                                                ' category.
                                                                Try
                                                                    ' First match wins; unmatched categories add
                                                                    ' nothing.
                                                                    If M_NodeStockItem = M_CC_1 Then

                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            ' The first cost centre reuses a row, and later ones
                                                                            ' append.
                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim M_CCRowBack2 As Integer = 0
                                                                            ' Fixed for this category while RowCount grows, so
                                                                            ' cost centre k goes to the ledger row + k.
                                                                            M_CCRowBack2 = M_Cnt_CC_1
                                                                            ' Example: ledger row 50, an earlier category with 4
                                                                            ' cost centres on rows 50 to 53, RowCount 54: a
                                                                            ' one-cost-centre category writes on 54 - 4 = row
                                                                            ' 50, appends nothing, and leaves M_Cnt_CC_1 at 4 +
                                                                            ' 1 - 1 = 4.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(8).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(9).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else

                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(11).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_2 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim M_CCRowBack2 As Integer = 0
                                                                            M_CCRowBack2 = M_Cnt_CC_1
                                                                            ' Second slot, columns 12 to 15.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(12).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(13).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(14).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(14).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(15).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(15).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_3 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim M_CCRowBack2 As Integer = 0
                                                                            M_CCRowBack2 = M_Cnt_CC_1
                                                                            ' Third slot, columns 16 to 19.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(16).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(17).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(18).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(18).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(19).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(19).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_4 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim M_CCRowBack2 As Integer = 0
                                                                            M_CCRowBack2 = M_Cnt_CC_1
                                                                            ' Fourth slot, columns 20 to 23.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(20).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(21).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(22).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(22).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(23).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - M_CCRowBack2).Cells(23).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    End If

                                                                Catch ex As Exception
                                                                End Try

                                                            Else

                                                                ' Below the threshold each write targets the last
                                                                ' row of the grid.
                                                                M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText

                                                                Try
                                                                    If M_NodeStockItem = M_CC_1 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            ' The first cost centre of the first writing
                                                                            ' category shares the ledger row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_2 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = M_NodeStockItem
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_3 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    ElseIf M_NodeStockItem = M_CC_4 Then
                                                                        Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each LC1_Node As XmlNode In LC1_NodeLst

                                                                            M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                                            M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                                            If M_Cnt_CC_2 = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = M_NodeStockItem

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = M_NodeLedName

                                                                            If M_NodeAmount_Place.Contains("-") = True Then
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = M_NodeAmount_Place.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If M_NodeAmount_Place.Contains("=") = True Then
                                                                                    Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = M_NodeAmount_Place
                                                                                End If

                                                                            End If

                                                                            M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                                        Next

                                                                    End If

                                                                Catch ex As Exception

                                                                End Try

                                                            End If

                                                        Catch ex As Exception

                                                        End Try

                                                        ' Same rule: the first writing category sets the
                                                        ' distance, and each later one adds its count minus
                                                        ' one. Example: 1, then 2 cost centres give 1, then
                                                        ' 1 + 2 - 1 = 2.
                                                        If M_Cnt_CC_1 = 0 Then
                                                            M_Cnt_CC_1 = M_Cnt_CC_2
                                                        ElseIf M_Cnt_CC_2 > 0 Then
                                                            ' A category with no cost centres does not come here.
                                                            M_Cnt_CC_1 = M_Cnt_CC_1 + (M_Cnt_CC_2) - 1
                                                        End If

                                                        M_Cnt_Rows = M_Cnt_Rows + (4)

                                                    Next

                                                End If

                                            ElseIf DB_DisplayResults = "Column-Wise" Then    'Column-Wise

                                                Dim C_NodeLst As XmlNodeList = L_Node_AllLedEnt.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim M_C_Node_List As Integer = 0
                                                M_C_Node_List = C_NodeLst.Count
                                                ' One flag per all-ledger entry: "1" with no
                                                ' categories, "0" with some.
                                                If Rb_Monthly_CCVouchers.Checked = True Then
                                                    ' Flags here also come from entries after the first
                                                    ' in each listing, so an entry with categories in
                                                    ' any listing keeps every listing of the voucher.
                                                    If M_C_Node_List = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If

                                                ' Shared across categories, so each cost centre
                                                ' after the entry's first appends a row.
                                                Dim M_Cnt_CC_2 As Integer = 0
                                                For Each C_Node_Lvl As XmlNode In C_NodeLst
                                                    M_NodeStockItem = ""
                                                    M_NodeLedName = ""
                                                    M_NodeAmount_Place = ""

                                                    ' A missing element throws out to the all-ledger Try
                                                    ' and skips the voucher's remaining all-ledger
                                                    ' entries.
                                                    M_NodeStockItem = C_Node_Lvl.SelectSingleNode("CATEGORY").InnerText
                                                    Dim LC1_NodeLst As XmlNodeList = C_Node_Lvl.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                    For Each LC1_Node As XmlNode In LC1_NodeLst

                                                        M_NodeLedName = LC1_Node.SelectSingleNode("NAME").InnerText
                                                        M_NodeAmount_Place = LC1_Node.SelectSingleNode("AMOUNT").InnerText

                                                        If M_Cnt_CC_2 = 0 Then

                                                        Else
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If

                                                        ' Column-Wise ignores the slot order and always uses
                                                        ' columns 8 to 11.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = M_NodeStockItem

                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = M_NodeLedName

                                                        If M_NodeAmount_Place.Contains("-") = True Then
                                                            If M_NodeAmount_Place.Contains("=") = True Then
                                                                Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_CC_Amount(1).Replace("-" & ChrW(8377) & " ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = M_NodeAmount_Place.Replace("-", "")
                                                            End If

                                                        Else
                                                            If M_NodeAmount_Place.Contains("=") = True Then
                                                                Dim M_CC_Amount() As String = M_NodeAmount_Place.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_CC_Amount(1).Replace(" " & ChrW(8377) & " ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = M_NodeAmount_Place
                                                            End If
                                                        End If

                                                        M_Cnt_CC_2 = M_Cnt_CC_2 + 1

                                                    Next

                                                    'Assign values to Previous voucher type and number to avoid duplication in case of CC CW in next iteration
                                                    Previous_VoucherType = M_NodeVchType
                                                    Previous_VoucherNumber = M_NodeVchNumber

                                                Next

                                            End If

                                        End If

                                    End If

                                    ' Counted after the entry and its cost-centre rows, so the
                                    ' next entry appends below.
                                    M_Cnt = M_Cnt + 1
                                Next

                            Catch ex As Exception

                            End Try
                            ' Allocations come last, after both ledger lists, in document order,
                            ' with no cost centres.
                            Try
                                'Getting data from All Inventory entries which are intermediate result due to different format in tally (xml structure) when cost centres attached to inventory LEDGERHEADINGS
                                Dim M_NodeLst_InvntryAllocation As XmlNodeList = T_node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                                ' Each allocation after the voucher's first entry appends a row;
                                ' an empty list adds none.
                                For Each L_Node_Invntry_Alloc As XmlNode In M_NodeLst_InvntryAllocation

                                    ' True only when neither ledger list had entries.
                                    If M_Cnt = 0 Then

                                        Dim M_NodeDocLedgerNameX As String = ""
                                        Dim M_NodeDocAmount_PlaceX As String = ""

                                        Try

                                            M_NodeDocLedgerNameX = L_Node_Invntry_Alloc.SelectSingleNode("LEDGERNAME").InnerText
                                            M_NodeDocAmount_PlaceX = L_Node_Invntry_Alloc.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        ' With M_Cnt at 0, the first allocation fills the
                                        ' listing's header row, as in the All path.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                        ' Inventory allocation amounts use the same column 4/5
                                        ' split.
                                        If M_NodeDocAmount_PlaceX.Contains("-") = True Then
                                            If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                                Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                            End If

                                        Else
                                            If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                                Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                            End If

                                        End If

                                    Else

                                        ' A later allocation gets its own row with repeated
                                        ' voucher fields.
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31

                                        Catch ex As Exception

                                        End Try

                                        ' Following writes go to this new last row.
                                        M_DGV_DisplayExt.Rows.Add()

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = M_NodeDocVchDate
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = M_NodeVchType

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = M_NodeVchNumber
                                        ' Narration is not repeated here.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = M_NodePartyName

                                        Dim M_NodeDocLedgerNameX As String = ""
                                        Dim M_NodeDocAmount_PlaceX As String = ""

                                        Try

                                            M_NodeDocLedgerNameX = L_Node_Invntry_Alloc.SelectSingleNode("LEDGERNAME").InnerText
                                            M_NodeDocAmount_PlaceX = L_Node_Invntry_Alloc.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = M_NodeDocLedgerNameX

                                        ' A minus anywhere goes to column 4, otherwise column 5.
                                        If M_NodeDocAmount_PlaceX.Contains("-") = True Then
                                            If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                                Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_Amount_Place(1).Replace("-" & ChrW(8377) & " ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = M_NodeDocAmount_PlaceX.Replace("-", "")
                                            End If

                                        Else
                                            If M_NodeDocAmount_PlaceX.Contains("=") = True Then
                                                Dim M_Amount_Place() As String = M_NodeDocAmount_PlaceX.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_Amount_Place(1).Replace(" " & ChrW(8377) & " ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = M_NodeDocAmount_PlaceX
                                            End If

                                        End If

                                    End If
                                    ' Each later allocation appends its own row.
                                    M_Cnt = M_Cnt + 1
                                Next

                            Catch ex As Exception

                            End Try

                        End If

                    Next   'Next for each voucher type from Selected Voucher

                Next
                ' The last voucher has no following voucher to run the check above, so
                ' it is checked here.
                If Ary_TransWithoutCC_Month.Count > 0 AndAlso Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' Covers every listing of the last voucher, since Prev_FirstRow was set before
                    ' its checked-item loop; a last voucher with no matching type added no rows,
                    ' so Prev_FirstRow equals RowCount and the loop does not run.
                    For r = Prev_FirstRow To M_DGV_DisplayExt.RowCount - 1
                        For c = 0 To 29
                            M_DGV_DisplayExt.Rows(r).Cells(c).Value = ""
                        Next
                    Next
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
