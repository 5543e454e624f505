' Turns the voucher reply text into an XmlDocument, parsing it from memory first and falling back
' to a file on disk, then appends rows to M_DGV_DisplayExt for each VOUCHER it finds. Each write
' addresses a row by counting back from RowCount, so the order of the Rows.Add calls is what binds
' each value to its row. Form-level state links one voucher to the next. Ary_TransWithoutCC_Month
' collects per-ledger flags that are read back at the start of the next voucher, and once more
' after the loop, to empty the rows of the voucher before. Ary_ListOfCC chooses which categories
' reach the Row-Wise cost-centre cells. GlobalVariable1.DB_DisplayResults and the form's check
' boxes pick the layout, while the two top-level branches differ only in which vouchers are
' written and how many times.
Imports System.Xml

Partial Public Class Frm_CostCentre
    ''' <summary>
    ''' Fills M_DGV_DisplayExt from the XML held in responseFromTallyServer, with one or more
    ''' rows per voucher. M_Rb_Ext_All takes every voucher, and M_Rb_Ext_Select takes only
    ''' vouchers whose type is checked in M_Chk_Ext_VchType. If neither option is checked,
    ''' nothing happens. Rows are appended to what the grid already holds; nothing here removes
    ''' a row. Cell layout: 0 date, 1 ledger, 2 voucher type, 3 voucher number, 4 amount that
    ''' carried a minus sign, 5 any other amount, 6 party, 7 narration. Cells 8 to 23 hold four
    ''' cost-centre groups, each made of category, centre name, minus-sign amount and other
    ''' amount. Every exception raised below is caught inside this method, so a bad reply yields
    ''' fewer or emptier rows rather than an error.
    ''' </summary>
    Private Sub Optimise_Code1()
        ' Both branches run the same per-voucher steps. The Select branch adds the
        ' voucher-type filter and restarts icount for each matching checked item.
        If M_Rb_Ext_All.Checked = True Then
            '===IMPORT ALL TRANSACTIONS
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so a single one
                ' would make XmlDocument.Load reject the whole reply. Replacing it with a
                ' space keeps the text length and the position of everything else. The Try
                ' only matters when the response is Nothing; the load below then fails as well
                ' and goes to its fallback.
                responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            'Here we are trying to get the XML file into XML Document, if it failed because of invalid XML file then we will correct the XML file 
            'and convert into XML Document
            Try
                ' A new document is built for each call, so nothing from an earlier reply is
                ' reused.
                Dim xmlDoc As New XmlDocument
                ' Parsing through a StringReader keeps the first attempt in memory. The disk
                ' fallback below runs only when this Load throws, so a well-formed reply never
                ' touches test_Db.XML.
                Try
                    ' First attempt: parse the reply text exactly as received, after the
                    ' Chr(5) replacement above.
                    xmlDoc.Load(New IO.StringReader(responseFromTallyServer))
                Catch ex As Exception

                    ' Fallback used when the reply text is not well-formed XML. After
                    ' GetNewXMLFile, the document is read from test_Db.XML under
                    ' pfFolderPath\WINCER\T_CAAT, not from responseFromTallyServer. If that
                    ' file is missing or still not well-formed, this Load throws outside the
                    ' inner Try. The outer Catch then ends the branch with no rows added.
                    GetNewXMLFile(responseFromTallyServer)
                    ' The folder and file name are fixed apart from pfFolderPath, so every
                    ' fallback, in this branch or the Select branch, reads the same path. Whatever
                    ' that file holds when this line runs is what the grid shows.
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try

                ' The path starts with a slash, so it is matched from the document root rather
                ' than from DocumentElement. A reply with any other nesting gives an empty
                ' list and adds no rows. Vouchers are handled in document order, and that
                ' order is the order of rows in the grid.
                Dim NodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' Starting at the current RowCount matters on the first voucher. Flags that an
                ' earlier call left in Ary_TransWithoutCC_Month then span RowCount - Prev_FirstRow
                ' = 0 rows, so rows from earlier imports are not emptied.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Each voucher writes its rows at the bottom of the grid. Every later step
                ' addresses rows by counting back from RowCount, so the order of steps inside
                ' this loop decides which cells each write lands in.
                For Each xx As XmlNode In NodeList

                    ' The check reads the flags before this voucher's Clear further down, so the
                    ' list still holds what the previous voucher added. Example: flags "1" and "1"
                    ' from a voucher whose header went to row 10, with the grid now at 13 rows,
                    ' give a span of 13 - 10 = 3, and rows 12, 11 and 10 are emptied in that
                    ' order.
                    Try
                        ' Deferred clean-up for the previous voucher, run before the current
                        ' one adds anything. Ary_TransWithoutCC_Month is only filled in
                        ' Column-Wise mode with Rb_Monthly_CCVouchers checked. It gets "1" for
                        ' each ALLLEDGERENTRIES ledger that had no cost-centre category and
                        ' "0" for each that had one. When no "0" is present, that voucher had
                        ' no categories at all, and all of its rows, from Prev_FirstRow to the
                        ' bottom, are blanked. An empty list also takes this branch, but the
                        ' loop then runs zero times and nothing changes.
                        If Ary_TransWithoutCC_Month.Contains("0") Then

                        Else
                            ' Rows are counted back from the bottom of the grid: i = 1 is the
                            ' last row. Rows appended after the flagged ledgers, such as
                            ' inventory allocation rows, are blanked with the rest of that
                            ' voucher. If an exception ends the loop, rows already blanked stay
                            ' blank, and the Catch moves on to the current voucher.
                            For i = 1 To If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                                ' Cells 0 to 29 are emptied but the row itself is kept, so the
                                ' grid shows one empty line per flagged row. Cell 30 is left
                                ' as it was.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(0).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(6).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(7).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(8).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(9).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(10).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(11).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(12).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(13).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(14).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(15).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(16).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(17).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(18).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(19).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(20).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(21).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(22).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(23).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(28).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(29).Value = ""
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    ' Per-voucher values start empty. A tag that is missing or fails to read
                    ' therefore leaves an empty cell, not the previous voucher's value.
                    Dim date1 = ""
                    Dim vchtype = ""
                    Dim vNo = ""
                    Dim PartyName = ""
                    '=====VOUCHER_NUMBER
                    Dim Narration As String = Nothing, u As String = Nothing
                    ' These three are reset to "" at the start of each category. A NAME or AMOUNT
                    ' read that fails throws before any cell is written, so a value left over from
                    ' an earlier centre never reaches the grid.
                    Dim CostCentre_Category As String = Nothing, CostCentre_Name As String = Nothing, CostCentre_Amount As String = Nothing
                    ' The default "NO" means a voucher whose ISOPTIONAL cannot be read is
                    ' treated as regular and gets no prefix on its number.
                    Dim IS_Optional As String = "NO"
                    ' The list is cleared only after the check above has used it, so it only
                    ' ever describes the voucher just before the current one. Clearing comes
                    ' before the Attendance skip, so an Attendance voucher still empties the
                    ' list and the voucher after it blanks nothing. The last voucher in the
                    ' reply is checked after the loop.
                    Ary_TransWithoutCC_Month.Clear()
                    '===Date
                    Try
                        ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL are read in that
                        ' order inside one Try. A missing tag raises on InnerText of Nothing,
                        ' and every tag after it keeps its default. For example, a missing
                        ' DATE also leaves the type and number empty and skips the Attendance
                        ' test.
                        date1 = xx.SelectSingleNode("DATE").InnerText

                        '===Voucher_Type
                        vchtype = xx.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        '===Skip Attendance voucher
                        Try
                            ' This is an exact, case-sensitive match, while the voucher-type
                            ' filter in the Select branch ignores case; a type written
                            ' "attendance" is not skipped here. Continue For leaves before any
                            ' row is added, so a skipped voucher puts nothing in the grid.
                            If vchtype = "Attendance" Then
                                ' Continue For also skips the Prev_FirstRow update further down,
                                ' so Prev_FirstRow still points at the previous voucher's header.
                                ' That stale start row goes unused, because the flags were just
                                ' cleared and the next voucher's check spans zero rows.
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try

                        ' A missing VOUCHERNUMBER ends the Try here. IS_Optional then keeps "NO",
                        ' and the empty number gets no prefix.
                        vNo = xx.SelectSingleNode("VOUCHERNUMBER").InnerText
                        ' ISOPTIONAL is read after the number. When only ISOPTIONAL is missing,
                        ' vNo keeps the number read on the line before, without a prefix.
                        IS_Optional = xx.SelectSingleNode("ISOPTIONAL").InnerText

                        ' LCase on both sides makes YES, Yes and yes all count. The prefix has
                        ' no separator: number 45 becomes "(Optional)45". That text goes into
                        ' column 3 on every row of the voucher and into
                        ' Previous_VoucherNumber.
                        If LCase(IS_Optional) = LCase("Yes") Then
                            vNo = "(Optional)" & vNo
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        ' PARTYNAME and NARRATION each sit in their own Try. A voucher without
                        ' them still gets its rows, with PartyName left as "" and Narration as
                        ' Nothing.
                        PartyName = xx.SelectSingleNode("PARTYNAME").InnerText

                    Catch ex As Exception

                    End Try

                    '=====NARRATION
                    Try
                        ' InnerText joins all the text under NARRATION, line breaks included, into
                        ' the single string that goes to cell 7.
                        Narration = xx.SelectSingleNode("NARRATION").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        ' Only the first eight characters are used. A longer DATE passes this
                        ' test, and anything after the eighth character is ignored.
                        If date1 IsNot Nothing AndAlso date1.Length >= 8 Then
                            ' DATE is taken as eight characters in year, month, day order:
                            ' "20240315" gives day "15", month "03" and year "2024". The CDate
                            ' result is overwritten on the next line, so CDate only decides
                            ' which path builds u. When the parts do not form a date under the
                            ' current culture, the Catch builds the same text, so both paths
                            ' give u the same value.
                            u = CDate(date1.Substring(6, 2) & "/" & date1.Substring(4, 2) & "/" & date1.Substring(0, 4))

                            ' The displayed date is the day, the month name from getMonthName
                            ' and the year, joined by single spaces. Example: "15 " &
                            ' getMonthName("03") & " 2024".
                            u = date1.Substring(6, 2) & " " & getMonthName(date1.Substring(4, 2)) & " " & date1.Substring(0, 4)
                        End If

                    Catch ex As Exception
                        ' Same text as the Try path, built without CDate. A DATE shorter than
                        ' eight characters, or a missing DATE, never reaches here and leaves u
                        ' as Nothing.
                        u = date1.Substring(6, 2) & " " & getMonthName(date1.Substring(4, 2)) & " " & date1.Substring(0, 4)
                    End Try

                    Try
                        ' ColumnCount is set to 31 before each Rows.Add so that indices 0 to
                        ' 30 exist on the new row; writes in this method go no higher than 29.
                        ' Setting the current value changes nothing. A grid that had more
                        ' columns loses the extra ones. The setter throws when the grid cannot
                        ' take the change, for example when it is data-bound, and the Catch
                        ' lets the import go on with the columns it already has.
                        M_DGV_DisplayExt.Refresh()
                        ' Refresh repaints the grid before the column change. This pair runs
                        ' before the header row and before every appended ledger and allocation
                        ' row, so its cost grows with the number of rows written.
                        M_DGV_DisplayExt.ColumnCount = 31
                    Catch ex As Exception

                    End Try

                    ' Header row of the voucher. Only this row gets the narration. Rows
                    ' appended later for further entries repeat the date, type, number and
                    ' party but leave column 7 empty.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' Prev_FirstRow, taken just before this Add, equals the index the header row
                    ' receives. That index is where the next voucher's blanking stops counting
                    ' back.
                    M_DGV_DisplayExt.Rows.Add()
                    ' RowCount - 1 is taken to be the row just added. That holds only while
                    ' the grid shows no new-record row at the bottom. With AllowUserToAddRows
                    ' on, Rows.Add inserts above that row, and these writes would miss the
                    ' added row.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = u
                    ' Cell 1 and cells 4 and 5 are left for the first entry found below. A voucher
                    ' with no entry under any of the three tags keeps a header row whose ledger
                    ' and amount cells are empty.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = Narration

                    ' Entries are read in three passes: LEDGERENTRIES.LIST here, then
                    ' ALLLEDGERENTRIES.LIST, then the accounting allocations under inventory
                    ' entries. Every entry found under any of them becomes a row of its own.
                    ' Only the ALLLEDGERENTRIES pass reads cost-centre categories.
                    Dim ledlist As XmlNodeList = xx.SelectNodes("LEDGERENTRIES.LIST")

                    ' icount counts the entry rows written for this voucher. It carries on
                    ' through the ALLLEDGERENTRIES loop and the inventory loop below without
                    ' being reset. It is 0 only for the very first entry found under any of
                    ' the three tags, and that entry fills the header row instead of appending
                    ' one.
                    Dim icount As Integer = 0

                    ' SelectNodes with a bare element name returns only direct children of the
                    ' voucher, in document order. LEDGERENTRIES.LIST elements nested deeper are
                    ' not read here.
                    For Each ledAcc As XmlNode In ledlist

                        ' The first entry reuses the header row added above. A voucher whose
                        ' only entries are N ledger entries without categories therefore takes
                        ' N rows, not N + 1.
                        If icount = 0 Then
                            Dim LedName1 = ""
                            Dim Amount1 = ""
                            Try
                                ' If LEDGERNAME is missing, the exception skips the AMOUNT
                                ' read as well. Both stay "", and the row shows an empty
                                ' ledger with an empty amount in column 5.
                                LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                ' AMOUNT stays text. Nothing here parses it as a number, so the
                                ' grid shows it as written, apart from the sign and marker
                                ' handling below.
                                Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            ' The header row therefore shows this first entry's ledger next to the
                            ' voucher's narration.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                            ' The sign of the amount text decides the column. Text with a
                            ' minus sign anywhere goes to column 4 with the sign removed, and
                            ' anything else goes to column 5. Without "=", every minus is
                            ' dropped: "-1500.00" becomes "1500.00" in column 4. With "=",
                            ' only the part after the first "=" is kept and the "-₹ " marker
                            ' is removed: "x = -₹ 800.00" gives " 800.00", leading space
                            ' included. A part after a second "=" is discarded. An empty
                            ' amount has no minus and lands in column 5 as "".
                            If Amount1.Contains("-") Then
                                ' The minus test looks at the whole text, including any part
                                ' before "=" that the split below then drops. The column is chosen
                                ' before the split.
                                If Amount1.Contains("=") Then
                                    ' Contains("=") guarantees at least two parts, so s1(1) always
                                    ' exists.
                                    Dim s1() As String = Amount1.Split("=")
                                    ' Only the exact "-₹ " marker is removed. A bare minus after
                                    ' "=" is kept: "x = -800.00" gives " -800.00" in column 4.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                End If
                            Else
                                If Amount1.Contains("=") Then
                                    ' Text after "=" without the " ₹ " marker is kept as it is,
                                    ' leading space included: "x = 800.00" gives " 800.00" in
                                    ' column 5.
                                    Dim s2() As String = Amount1.Split("=")
                                    ' The marker removed on the positive side is " ₹ " with a
                                    ' space on each side. "x = ₹ 800.00" therefore gives
                                    ' "800.00", without the leading space the minus side
                                    ' keeps.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                End If
                            End If

                        Else
                            ' Each further ledger gets a row of its own that repeats the
                            ' voucher's date, type, number and party, so the row can be read
                            ' or sorted on its own. The narration stays only on the header
                            ' row.
                            Try
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try

                            ' Appending here moves RowCount - 1 to the new row, so every write
                            ' below goes to this ledger's row, not the header row.
                            M_DGV_DisplayExt.Rows.Add()
                            ' u, vchtype, vNo and PartyName were fixed before the entry passes
                            ' began. Every row of the voucher therefore carries identical values
                            ' in cells 0, 2, 3 and 6.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = u
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                            Dim LedName1 = ""
                            Dim Amount1 = ""
                            Try
                                ' The row was appended before this read. A failed read still
                                ' leaves a row with the voucher columns filled and the ledger
                                ' empty.
                                LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try

                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                            ' Same sign rule as the first entry: text containing a minus goes
                            ' to column 4 with the sign removed, other text goes to column 5,
                            ' and with "=" only the part after it is kept.
                            If Amount1.Contains("-") Then
                                If Amount1.Contains("=") Then
                                    Dim s1() As String = Amount1.Split("=")
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                End If
                            Else
                                If Amount1.Contains("=") Then
                                    Dim s2() As String = Amount1.Split("=")
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                End If
                            End If
                        End If

                        ' icount is raised after every entry, whatever was read. An entry
                        ' whose fields all failed still counts as a written row, so the
                        ' entries after it append rows of their own.
                        icount = icount + 1
                    Next
                    ' Any exception not caught further in, such as a missing CATEGORY in
                    ' Column-Wise mode, ends the ALLLEDGERENTRIES pass for this voucher only.
                    ' The inventory pass below still runs with whatever icount had reached.
                    Try
                        ' Only direct ALLLEDGERENTRIES.LIST children are matched. Neither pass
                        ' checks what the other wrote, so an entry that appears under both
                        ' LEDGERENTRIES.LIST and ALLLEDGERENTRIES.LIST is written twice, once by
                        ' each pass.
                        Dim allLedlist As XmlNodeList = xx.SelectNodes("ALLLEDGERENTRIES.LIST")
                        '===From the vouchers posted through APIs are self balanced by default.  
                        ' See that Group A and Group B have two different options for populating Cost Centre/Category.  
                        ' The ID of Group A = 'categoryallocations' and the ID for Group B= 'costcentreallocations'. 

                        For Each ledAcc As XmlNode In allLedlist
                            ' icount is still 0 only when the voucher had no LEDGERENTRIES
                            ' entry. This first ALLLEDGERENTRIES entry then fills the header
                            ' row, and its cost-centre block starts on that row.
                            If icount = 0 Then
                                Dim LedName1 = ""
                                Dim Amount1 = ""
                                Try
                                    LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                ' Nothing had been written to column 1 of the header row yet,
                                ' because icount is 0.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                ' Same split as for LEDGERENTRIES. Text containing a minus
                                ' goes to column 4 stripped of the sign or of the "-₹ "
                                ' marker, and other text goes to column 5.
                                If Amount1.Contains("-") Then
                                    If Amount1.Contains("=") Then
                                        Dim s1() As String = Amount1.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                    End If
                                Else
                                    If Amount1.Contains("=") Then
                                        Dim s2() As String = Amount1.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                    End If
                                End If

                                Dim s As String = Nothing
                                Try
                                    s = ledAcc.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try

                                ' Cost-centre cells are filled only when M_Chk_CostCentre1 is
                                ' checked. DB_DisplayResults is compared case-sensitively with
                                ' "Row-Wise" and "Column-Wise"; any other value writes no
                                ' cost-centre data, and the ledger row keeps its values.
                                If M_Chk_CostCentre1.Checked = True Then
                                    If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then

                                        ' Only CATEGORYALLOCATIONS.LIST directly under this
                                        ' ledger entry is read. Cost centres placed elsewhere
                                        ' in the entry do not reach the grid from here.
                                        Dim CC_Categrories = ledAcc.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim category_count As Integer = 0
                                        ' category_count only decides between emptying the row and
                                        ' walking the categories. The loop below walks
                                        ' CC_Categrories itself.
                                        category_count = CC_Categrories.Count
                                        ' In Row-Wise mode, a ledger without any category is
                                        ' emptied in cells 0 to 29 rather than removed, and
                                        ' the row stays as an empty line. Here that row is the
                                        ' header row, so the voucher's date, type, number,
                                        ' party and narration are emptied with it. Later rows
                                        ' of the voucher still carry the date, type, number
                                        ' and party.
                                        If category_count = 0 Then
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
                                            ' k counts the centres written for the current
                                            ' category and restarts at 0 for each category. k1
                                            ' carries across categories and tracks how many rows
                                            ' this ledger's block spans, so that RowCount - k1
                                            ' is the ledger's first row. Example: a first
                                            ' category with 3 centres fills rows R, R + 1 and R
                                            ' + 2, k1 becomes 3, and RowCount - 3 is R.
                                            Dim k As Integer = 0
                                            Dim k1 As Integer = 0
                                            Dim t1 As Integer = 0
                                            ' Each category is matched against up to four names
                                            ' in Ary_ListOfCC, in list order. The first name
                                            ' fills cells 8 to 11, the second 12 to 15, the
                                            ' third 16 to 19 and the fourth 20 to 23. Each group
                                            ' holds category, centre name, minus-sign amount and
                                            ' other amount. A category matching none of the four
                                            ' writes nothing and appends no row.
                                            For Each ast As XmlNode In CC_Categrories
                                                CostCentre_Category = "" : CostCentre_Name = "" : CostCentre_Amount = ""
                                                k = 0
                                                ' The four names are read again for every category.
                                                ' An index past the end of Ary_ListOfCC, or a
                                                ' Nothing list, throws and leaves that name as
                                                ' Nothing, so a shorter list leaves the later column
                                                ' groups unused. VB string comparison treats Nothing
                                                ' as "", so a CATEGORY with empty text matches the
                                                ' first name that is unset.
                                                Dim Cusot_CC1 As String = Nothing, cust_CC_2 As String = Nothing, Cust_CC_3 As String = Nothing, Cust_CC_4 As String = Nothing
                                                Try
                                                    Cusot_CC1 = Ary_ListOfCC(0)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    cust_CC_2 = Ary_ListOfCC(1)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Cust_CC_3 = Ary_ListOfCC(2)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Cust_CC_4 = Ary_ListOfCC(3)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    ' k1 > 1 means the ledger's block already spans
                                                    ' two or more rows, so each centre is written
                                                    ' RowCount - k1 rows up, level with the ledger's
                                                    ' first row. Example: after a 3-centre first
                                                    ' category, k1 is 3 and the next category's first
                                                    ' centre goes to RowCount - 3, the ledger row. Each
                                                    ' further centre of that category still appends a
                                                    ' row. Because RowCount grows while k1 does not, the
                                                    ' target moves down one row each time, so the second
                                                    ' centre lands on the block's second row. The newly
                                                    ' appended rows are left empty at the bottom until a
                                                    ' later category reaches them.
                                                    If k1 > 1 Then
                                                        ' CATEGORY is read inside the outer Try. If it is
                                                        ' missing, the whole category is skipped with k at
                                                        ' 0, which then leaves k1 as it was.
                                                        CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            ' The comparison is exact and case-sensitive. The
                                                            ' ElseIf chain means a category matches at most one
                                                            ' group, even if the same name appears twice in
                                                            ' Ary_ListOfCC.
                                                            If CostCentre_Category = Cusot_CC1 Then
                                                                ' Centres are taken in document order from the
                                                                ' COSTCENTREALLOCATIONS.LIST elements directly under
                                                                ' this category.
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    ' NAME and AMOUNT are read before any row is added.
                                                                    ' A centre missing either changes nothing in the
                                                                    ' grid and ends the category through the Catch
                                                                    ' below, with k counting only the centres already
                                                                    ' written.
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    ' The first centre of each category reuses an
                                                                    ' existing row. Only later centres of the same
                                                                    ' category append one.
                                                                    If k = 0 Then

                                                                    Else
                                                                        ' Appending before the write is what moves RowCount
                                                                        ' - t down one row per centre while t stays fixed.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' t holds k1 as it stood before this category; k1
                                                                    ' itself changes only after the category's loop.
                                                                    ' Every centre of the category is therefore placed
                                                                    ' relative to the same count.
                                                                    Dim t As Integer = 0
                                                                    ' Example: with k1 = 4 and RowCount = 20, this
                                                                    ' category's first centre writes row 16. After one
                                                                    ' append RowCount is 21, and the second centre
                                                                    ' writes row 17.
                                                                    t = k1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(8).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(9).Value = CostCentre_Name

                                                                    ' The centre amount follows the ledger amount's sign
                                                                    ' rule. Text with a minus goes to the group's third
                                                                    ' cell with the sign or the "-₹ " marker removed,
                                                                    ' and other text goes to the fourth cell.
                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        ' The same "-₹ " removal applies here. A centre
                                                                        ' amount such as "x = -250.00", with a bare minus,
                                                                        ' keeps it and gives " -250.00" in cell 10.
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(11).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = cust_CC_2 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim t As Integer = 0
                                                                    t = k1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(12).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(13).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(14).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(14).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(15).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(15).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = Cust_CC_3 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim t As Integer = 0
                                                                    t = k1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(16).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(17).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(18).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(18).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(19).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(19).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = Cust_CC_4 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim t As Integer = 0
                                                                    t = k1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(20).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(21).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(22).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(22).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(23).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(23).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception

                                                        End Try

                                                    Else
                                                        ' With k1 at 0 or 1, centres are written to the
                                                        ' current last row and each centre after the first
                                                        ' appends below it. For the first category, and when
                                                        ' k1 is 1, the last row is the ledger's own row.
                                                        ' Example: a first category with 2 centres fills
                                                        ' rows R and R + 1, and a second category then
                                                        ' takes the path above and starts on R.
                                                        CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText
                                                        ' In this path CATEGORY is read just before this
                                                        ' Try, inside the outer one. A missing CATEGORY
                                                        ' therefore skips the category with k at 0 and
                                                        ' leaves the last row as it was.
                                                        Try
                                                            If CostCentre_Category = Cusot_CC1 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    ' In this path only the ledger's first written
                                                                    ' centre uses the ledger row itself. Every later
                                                                    ' centre appends and writes to the new last row.
                                                                    If k = 0 Then

                                                                    Else
                                                                        ' Example with k1 = 1: the ledger row R is still the
                                                                        ' last row. This category's first centre shares R,
                                                                        ' and its second centre appends and fills R + 1.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' Writes go to RowCount - 1, the current last row,
                                                                    ' not to a position counted from the ledger's first
                                                                    ' row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name

                                                                    ' Same sign rule as above, into cells 10 and 11 for
                                                                    ' the first chosen category.
                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = cust_CC_2 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = Cust_CC_3 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = Cust_CC_4 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If

                                                        Catch ex As Exception

                                                        End Try
                                                    End If

                                                Catch ex As Exception

                                                End Try

                                                ' Updates k1 once the category is done. The first
                                                ' category sets k1 to its own centre count. Each
                                                ' later category adds k - 1, which is the number of
                                                ' rows it appended, so k1 stays equal to the number
                                                ' of rows from the ledger's first row down to the
                                                ' bottom of the grid. Example: categories with 3,
                                                ' then 2, then 4 centres give k1 = 3, then 4, then
                                                ' 7. The ledger's block then spans 7 rows and
                                                ' RowCount - 7 is its first row. A category that
                                                ' wrote no centre (k = 0) leaves k1 as it was.
                                                If k1 = 0 Then
                                                    k1 = k
                                                ElseIf k > 0 Then
                                                    k1 = k1 + k - 1
                                                End If

                                                t1 = t1 + 4
                                            Next
                                        End If

                                    ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then

                                        Dim CC_Categrories = ledAcc.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim category_count As Integer = 0
                                        category_count = CC_Categrories.Count
                                        ' With Rb_Monthly_CCVouchers checked, each ledger adds
                                        ' one flag for the blanking step at the top of the
                                        ' next voucher: "1" when it has no category, "0" when
                                        ' it has at least one. The flag is set before the
                                        ' categories are read, so a ledger whose categories
                                        ' fail to read is still flagged "0".
                                        If Rb_Monthly_CCVouchers.Checked = True Then
                                            ' Flags are added only inside the M_Chk_CostCentre1
                                            ' check and only for ALLLEDGERENTRIES ledgers. With
                                            ' that box clear, or for a voucher whose entries sit
                                            ' only under LEDGERENTRIES.LIST or inventory
                                            ' allocations, the list stays empty and nothing is
                                            ' emptied.
                                            If category_count = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        ' BK1 counts centres across all categories of this
                                        ' ledger, unlike k in Row-Wise mode, which restarts
                                        ' per category. Only the ledger's very first centre
                                        ' shares the ledger row. Every other centre, in any
                                        ' category, appends a row of its own. All categories
                                        ' use the same cells 8 to 11, so cell 8 holding the
                                        ' category name is what tells them apart. Example:
                                        ' categories with 2 and 3 centres take 5 rows, 4 of
                                        ' them appended with only cells 8 to 11 filled.
                                        Dim BK1 As Integer = 0
                                        ' A category with no COSTCENTREALLOCATIONS.LIST writes no
                                        ' cost-centre cells and appends nothing. Its ledger is
                                        ' still flagged "0", because the flag depends only on the
                                        ' category count.
                                        For Each ast As XmlNode In CC_Categrories
                                            CostCentre_Category = "" : CostCentre_Name = "" : CostCentre_Amount = ""
                                            ' This read has no Try of its own, unlike the
                                            ' Row-Wise path. A category without CATEGORY, or a
                                            ' centre without NAME or AMOUNT, throws out to the
                                            ' Catch after the ALLLEDGERENTRIES loop. The
                                            ' remaining ledgers of this voucher are then not
                                            ' read, although its inventory allocations still
                                            ' are. Rows already written for this ledger stay.
                                            CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText

                                            ' Centres are read as direct children of this
                                            ' category, in document order.
                                            Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                            For Each cost_ As XmlNode In CC_List
                                                CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                ' Only the ledger's first centre, across all its
                                                ' categories, writes into the ledger row without
                                                ' appending.
                                                If BK1 = 0 Then

                                                Else
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If

                                                ' Every category goes into cells 8 to 11 in this
                                                ' mode, whatever its name. Ary_ListOfCC is not
                                                ' consulted, so every category of the ledger is
                                                ' shown.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCentre_Category
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name

                                                ' Same sign rule: text with a minus goes to cell 10
                                                ' without the sign or the "-₹ " marker, and other
                                                ' text goes to cell 11.
                                                If CostCentre_Amount.Contains("-") Then
                                                    If CostCentre_Amount.Contains("=") Then
                                                        Dim s1() As String = CostCentre_Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If CostCentre_Amount.Contains("=") Then
                                                        Dim s2() As String = CostCentre_Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                    End If
                                                End If
                                                BK1 = BK1 + 1
                                            Next

                                            ' Set after every category with this voucher's type
                                            ' and number, including any "(Optional)" prefix.
                                            ' Nothing is set for ledgers without categories or
                                            ' outside Column-Wise mode.
                                            Previous_VoucherType = vchtype
                                            Previous_VoucherNumber = vNo
                                        Next
                                    End If
                                End If

                            Else
                                ' A later ALLLEDGERENTRIES entry follows the same steps as the
                                ' first, but on a newly appended row that repeats the
                                ' voucher's date, type, number and party. Its cost-centre
                                ' block starts on that row, so in Row-Wise mode RowCount - k1
                                ' counts from it.
                                Try
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try

                                ' The ledger row must be appended before the cost-centre
                                ' block, because the block's first centre writes into the last
                                ' row.
                                M_DGV_DisplayExt.Rows.Add()
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = u
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName

                                Dim LedName1 = ""
                                Dim Amount1 = ""
                                Try
                                    LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try

                                ' LEDGERNAME and AMOUNT are read in one Try, so a missing name
                                ' also leaves the amount empty and sends "" to column 5.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1

                                ' Same sign-to-column rule as for the first entry. With "=",
                                ' only the text after the first "=" is kept.
                                If Amount1.Contains("-") Then
                                    If Amount1.Contains("=") Then
                                        Dim s1() As String = Amount1.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                    End If
                                Else
                                    If Amount1.Contains("=") Then
                                        Dim s2() As String = Amount1.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                    End If
                                End If

                                Dim s As String = Nothing
                                Try
                                    s = ledAcc.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try

                                ' Same conditions as for the first entry: the check box must
                                ' be set and DB_DisplayResults must be exactly "Row-Wise" or
                                ' "Column-Wise".
                                If M_Chk_CostCentre1.Checked = True Then
                                    If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then

                                        Dim CC_Categrories = ledAcc.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim category_count As Integer = 0
                                        category_count = CC_Categrories.Count
                                        ' Here the emptied row is the one just appended for
                                        ' this ledger. Only this ledger's line goes blank, and
                                        ' the header row keeps its values.
                                        If category_count = 0 Then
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
                                            ' Fresh counters per ledger. The block for this
                                            ' ledger starts on its own appended row, so k1
                                            ' counts rows from that row down.
                                            Dim k As Integer = 0
                                            Dim k1 As Integer = 0
                                            Dim t1 As Integer = 0

                                            ' Same four-group matching as for the first entry:
                                            ' the names in Ary_ListOfCC pick the cells, and
                                            ' unmatched categories add nothing.
                                            For Each ast As XmlNode In CC_Categrories
                                                CostCentre_Category = "" : CostCentre_Name = "" : CostCentre_Amount = ""
                                                k = 0
                                                Dim Cusot_CC1 As String = Nothing, cust_CC_2 As String = Nothing, Cust_CC_3 As String = Nothing, Cust_CC_4 As String = Nothing
                                                Try
                                                    Cusot_CC1 = Ary_ListOfCC(0)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    cust_CC_2 = Ary_ListOfCC(1)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Cust_CC_3 = Ary_ListOfCC(2)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Cust_CC_4 = Ary_ListOfCC(3)
                                                Catch ex As Exception

                                                End Try
                                                '=== Sometimes if the Cat 1 or Cat 2 is [-]-, then..
                                                '=== it will not go to Try, and comes Straight to CATCH block
                                                Try
                                                    ' Same threshold as above. With two or more rows
                                                    ' already in this ledger's block, writes are placed
                                                    ' RowCount - k1 rows up, level with the ledger's
                                                    ' row. Each further centre still appends one row at
                                                    ' the bottom.
                                                    If k1 > 1 Then
                                                        CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            If CostCentre_Category = Cusot_CC1 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    If k = 0 Then

                                                                    Else
                                                                        ' Example inside a later ledger's block. The ledger
                                                                        ' row is L, and a first category of 2 centres fills
                                                                        ' L and L + 1, so k1 = 2. A second category of 3
                                                                        ' centres then writes L, appends and writes L + 1,
                                                                        ' then appends and writes L + 2. That leaves k1 = 4
                                                                        ' and the block on rows L to L + 3.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' t is fixed at the pre-category value of k1 for
                                                                    ' every centre of this category.
                                                                    Dim t As Integer = 0
                                                                    t = k1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(8).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(9).Value = CostCentre_Name

                                                                    ' Same amount split as above, into the group for the
                                                                    ' first chosen category.
                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(11).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = cust_CC_2 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim t As Integer = 0
                                                                    t = k1

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(12).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(13).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(14).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(14).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(15).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(15).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = Cust_CC_3 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim t As Integer = 0
                                                                    t = k1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(16).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(17).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(18).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(18).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(19).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(19).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = Cust_CC_4 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim t As Integer = 0
                                                                    t = k1

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(20).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(21).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(22).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(22).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(23).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(23).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If

                                                        Catch ex As Exception

                                                        End Try
                                                    Else
                                                        ' With k1 at 0 or 1, writes go to the current
                                                        ' last row. That row is this ledger's own row only
                                                        ' while k1 is 0 or 1.
                                                        CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            If CostCentre_Category = Cusot_CC1 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' Written to RowCount - 1, which moves down with
                                                                    ' every appended row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                                        End If
                                                                    End If

                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = cust_CC_2 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = Cust_CC_3 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf CostCentre_Category = Cust_CC_4 Then
                                                                Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each cost_ As XmlNode In CC_List
                                                                    CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                    CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then

                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = CostCentre_Category
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CostCentre_Name

                                                                    If CostCentre_Amount.Contains("-") Then
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s1() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = s1(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = CostCentre_Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostCentre_Amount.Contains("=") Then
                                                                            Dim s2() As String = CostCentre_Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = s2(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = CostCentre_Amount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next

                                                            End If

                                                        Catch ex As Exception

                                                        End Try
                                                    End If

                                                Catch ex As Exception

                                                End Try

                                                ' Same update as above: the first category sets k1
                                                ' to its centre count, and each later one that wrote
                                                ' a centre adds k - 1.
                                                If k1 = 0 Then
                                                    k1 = k
                                                ElseIf k > 0 Then
                                                    k1 = k1 + k - 1
                                                End If

                                                t1 = t1 + 4
                                            Next

                                        End If

                                    ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then

                                        Dim CC_Categrories = ledAcc.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim category_count As Integer = 0
                                        category_count = CC_Categrories.Count
                                        ' One flag per later ledger as well, so the list count
                                        ' equals the number of ALLLEDGERENTRIES ledgers seen
                                        ' in this mode.
                                        If Rb_Monthly_CCVouchers.Checked = True Then
                                            ' Flags from every ALLLEDGERENTRIES ledger of the
                                            ' voucher go into one list. Flags "1", "0", "1"
                                            ' therefore contain a "0", and none of that voucher's
                                            ' rows are emptied.
                                            If category_count = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        ' The counter restarts per ledger. Each ledger's first
                                        ' centre writes into that ledger's own appended row.
                                        Dim BK1 As Integer = 0
                                        For Each ast As XmlNode In CC_Categrories
                                            CostCentre_Category = "" : CostCentre_Name = "" : CostCentre_Amount = ""
                                            ' No Try here either: a failed read leaves the
                                            ' ALLLEDGERENTRIES pass for the rest of this
                                            ' voucher.
                                            CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText

                                            Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                            For Each cost_ As XmlNode In CC_List

                                                CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                If BK1 = 0 Then

                                                Else
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If
                                                ' All categories share cells 8 to 11. The category
                                                ' name in cell 8 is the only thing that separates
                                                ' them.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCentre_Category
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name

                                                If CostCentre_Amount.Contains("-") Then
                                                    If CostCentre_Amount.Contains("=") Then
                                                        Dim s1() As String = CostCentre_Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If CostCentre_Amount.Contains("=") Then
                                                        Dim s2() As String = CostCentre_Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                    End If
                                                End If

                                                BK1 = BK1 + 1
                                            Next

                                            ' These two values are overwritten after each
                                            ' category of each ledger, so after the pass they
                                            ' hold the current voucher's type and number.
                                            Previous_VoucherType = vchtype
                                            Previous_VoucherNumber = vNo
                                        Next
                                    End If
                                End If
                            End If

                            ' icount rises for every ALLLEDGERENTRIES entry, including entries
                            ' whose row was blanked in Row-Wise mode, so later entries always
                            ' append.
                            icount = icount + 1
                        Next

                    Catch ex As Exception

                    End Try

                    '=== Getting the Cost Centre Rows for GST
                    '=== BY DEFAULT, THE COST CENTRES WILL BE PICKED FROM THE CATEGORIES
                    '=== BUT IF THE SAME COST_CENTRES HAS BEEN USED UNDER ALL INVOVETONRT ENTRIES FOR OUTWARD REVERSE CHARGE THEN IT GOES TO ALL INVENTORY
                    '=== HENCE THIS COST CENTRE CODE
                    Try
                        ' Relative path: the accounting allocations nested under each
                        ' inventory entry, in document order. These rows get only the ledger
                        ' and amount; cost-centre allocations under them are not read. Each
                        ' allocation is also handled separately from any ALLLEDGERENTRIES row
                        ' for the same ledger.
                        Dim AllInvEntryList As XmlNodeList = xx.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        ' Row-Wise emptying never applies to these rows; they keep their ledger
                        ' and amount whatever M_Chk_CostCentre1 and DB_DisplayResults hold. An
                        ' inventory entry with several accounting allocations gives one row for
                        ' each allocation.
                        For Each ledAcc As XmlNode In AllInvEntryList

                            ' icount is still 0 only when the voucher had no entry under
                            ' either ledger tag. The first allocation then fills the header
                            ' row.
                            If icount = 0 Then
                                Dim LedName1 = ""
                                Dim Amount1 = ""
                                Try
                                    LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' Column 1 of the header row is still empty at this point,
                                ' because no ledger entry came before.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                ' Same sign-to-column rule as for ledger entries.
                                If Amount1.Contains("-") Then
                                    If Amount1.Contains("=") Then
                                        Dim s1() As String = Amount1.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                    End If
                                Else
                                    If Amount1.Contains("=") Then
                                        Dim s2() As String = Amount1.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                    End If
                                End If

                            Else
                                ' Each further allocation appends a row that repeats the date,
                                ' type, number and party. Narration stays on the header row
                                ' only.
                                Try
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try

                                ' The row is appended before the reads below, so every allocation
                                ' found takes a row even when its LEDGERNAME or AMOUNT cannot be
                                ' read.
                                M_DGV_DisplayExt.Rows.Add()

                                ' These are the same four voucher columns every appended row gets,
                                ' so an inventory allocation row can be tied to its voucher by
                                ' date, type and number.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = u
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                                Dim LedName1 = ""
                                Dim Amount1 = ""
                                Try
                                    LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                ' Same amount split as everywhere above. Minus text goes to
                                ' column 4, and other text goes to column 5.
                                If Amount1.Contains("-") Then
                                    If Amount1.Contains("=") Then
                                        Dim s1() As String = Amount1.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                    End If
                                Else
                                    If Amount1.Contains("=") Then
                                        Dim s2() As String = Amount1.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                    End If
                                End If
                            End If

                            ' Incremented for every allocation, so only one entry per voucher
                            ' ever reuses the header row.
                            icount = icount + 1
                        Next
                    Catch ex As Exception

                    End Try

                Next
                ' The last voucher has no following voucher to run the check above, so
                ' it is checked here.
                If Ary_TransWithoutCC_Month.Count > 0 AndAlso Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' If the reply held no VOUCHER, Prev_FirstRow still equals RowCount and this
                    ' range is empty, so flags left by an earlier call empty nothing. If the last
                    ' voucher was an Attendance one, its Clear left the list empty and this block
                    ' is skipped.
                    For r = Prev_FirstRow To M_DGV_DisplayExt.RowCount - 1
                        For c = 0 To 29
                            M_DGV_DisplayExt.Rows(r).Cells(c).Value = ""
                        Next
                    Next
                End If

            Catch ex As Exception

            End Try

            '=====Speific CostCentre
        ElseIf M_Rb_Ext_Select.Checked = True Then
            Try
                ' Same Chr(5) replacement as in the All branch, done once for the whole reply.
                responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            'Here we are trying to get the XML file into XML Document, if it failed because of invalid XML file then we will correct the XML file 
            'and convert into XML Document
            Try
                ' Each branch builds its own document, so a reply is parsed once per call in
                ' whichever branch runs.
                Dim xmlDoc As New XmlDocument
                Try
                    xmlDoc.Load(New IO.StringReader(responseFromTallyServer))
                Catch ex As Exception

                    ' Same fallback as in the All branch. If test_Db.XML cannot be loaded, the
                    ' outer Catch ends this branch with no rows.
                    GetNewXMLFile(responseFromTallyServer)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try

                ' Matched from the document root. Vouchers are visited in document order,
                ' whether or not their type is checked.
                Dim NodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' As in the All branch, starting at RowCount makes the first voucher's blanking
                ' span zero rows, whatever flags an earlier call left.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Same per-voucher steps as the All branch. The voucher-type filter below
                ' decides whether this voucher adds any row.
                For Each xx As XmlNode In NodeList
                    Try
                        ' Same deferred blanking as in the All branch, based on the flags left
                        ' by the previous matching voucher.
                        If Ary_TransWithoutCC_Month.Contains("0") Then

                        Else
                            ' Counted back from the bottom row. An index below 0 throws, and
                            ' the Catch leaves the rows already blanked as they are.
                            For i = 1 To If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(0).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(6).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(7).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(8).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(9).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(10).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(11).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(12).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(13).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(14).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(15).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(16).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(17).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(18).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(19).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(20).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(21).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(22).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(23).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(28).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(29).Value = ""
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    ' Empty defaults, so a voucher with missing tags shows empty cells, not
                    ' the previous voucher's values.
                    Dim date1 = ""
                    Dim vchtype = ""
                    Dim vNo = ""
                    Dim PartyName = ""
                    '=====VOUCHER_NUMBER
                    Dim Narration As String = Nothing, u As String = Nothing
                    Dim CostCentre_Category As String = Nothing, CostCentre_Name As String = Nothing, CostCentre_Amount As String = Nothing
                    Dim IS_Optional As String = "NO"
                    ' The list is cleared for every voucher, including vouchers the type
                    ' filter below rejects. A rejected voucher between two matching ones
                    ' therefore resets the flags, and nothing is blanked at the start of the
                    ' voucher after it.
                    Ary_TransWithoutCC_Month.Clear()
                    '===Date
                    Try
                        ' The same read order applies: a missing tag leaves every later tag
                        ' among type, number and optional flag at its default.
                        date1 = xx.SelectSingleNode("DATE").InnerText

                        '===Voucher_Type
                        vchtype = xx.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        Try
                            ' The Attendance test is exact and case-sensitive. A skipped
                            ' voucher adds no row, and its Clear above has already emptied the
                            ' flags.
                            If vchtype = "Attendance" Then
                                ' This skip comes before Prev_FirstRow and the type filter. An
                                ' Attendance voucher therefore adds no row even when a checked
                                ' type matches it, for example "attendance" in lower case.
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try

                        vNo = xx.SelectSingleNode("VOUCHERNUMBER").InnerText
                        IS_Optional = xx.SelectSingleNode("ISOPTIONAL").InnerText

                        ' The optional prefix is part of the number text the filter copies
                        ' into column 3 and into Previous_VoucherNumber.
                        If LCase(IS_Optional) = LCase("Yes") Then
                            vNo = "(Optional)" & vNo
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        PartyName = xx.SelectSingleNode("PARTYNAME").InnerText

                    Catch ex As Exception

                    End Try

                    '=====NARRATION
                    Try
                        Narration = xx.SelectSingleNode("NARRATION").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        If date1 IsNot Nothing AndAlso date1.Length >= 8 Then
                            ' Same date handling as the All branch. It runs before the filter,
                            ' and a short or missing DATE leaves u as Nothing.
                            u = CDate(date1.Substring(6, 2) & "/" & date1.Substring(4, 2) & "/" & date1.Substring(0, 4))

                            u = date1.Substring(6, 2) & " " & getMonthName(date1.Substring(4, 2)) & " " & date1.Substring(0, 4)
                        End If

                    Catch ex As Exception
                        ' A DATE shorter than eight characters never reaches here.
                        u = date1.Substring(6, 2) & " " & getMonthName(date1.Substring(4, 2)) & " " & date1.Substring(0, 4)

                    End Try

                    ' Every checked type in M_Chk_Ext_VchType is compared with the voucher's
                    ' type. The test joins its parts with And, not AndAlso, so both
                    ' SelectedVoucher1.Contains and the type comparison run for each item. The
                    ' voucher is written once per matching checked item. Two checked items
                    ' whose texts differ only in case both match, and the voucher then appears
                    ' twice.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' The upper bound is worked out once, when the For starts. With no type
                    ' checked, the loop runs zero times and the voucher adds no row, although its
                    ' fields were already read. Prev_FirstRow is set once before the loop, so when
                    ' a voucher matches twice, the next voucher's blanking span covers both
                    ' copies, and the flags from both copies share one list.
                    For i = 0 To M_Chk_Ext_VchType.CheckedItems.Count - 1

                        ' The type comparison ignores case through LCase on both sides. The
                        ' checked item must also be found in SelectedVoucher1.
                        If SelectedVoucher1.Contains(M_Chk_Ext_VchType.CheckedItems(i).ToString) And LCase(vchtype) = LCase(M_Chk_Ext_VchType.CheckedItems(i).ToString) Then

                            Try
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try

                            ' Header row for this match. The voucher's date, type, number,
                            ' party and narration go here.
                            M_DGV_DisplayExt.Rows.Add()

                            ' Each match starts its own header row at the bottom of the grid.
                            ' Cells 1, 4 and 5 wait for the first entry of this match.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = u
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                            ' The narration is written only on the header row of each match.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = Narration

                            ' The entries are selected again for every match, so each copy lists
                            ' the same entries in the same order.
                            Dim ledlist As XmlNodeList = xx.SelectNodes("LEDGERENTRIES.LIST")

                            ' icount is declared inside the checked-item loop, so it restarts
                            ' at 0 for each match. Each match therefore gets its own header
                            ' row and its own set of entry rows.
                            Dim icount As Integer = 0

                            For Each ledAcc As XmlNode In ledlist
                                ' The first entry of this match fills the header row just
                                ' added for it.
                                If icount = 0 Then
                                    Dim LedName1 = ""
                                    Dim Amount1 = ""
                                    Try
                                        LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                    ' Same sign rule. Minus text goes to column 4 with the
                                    ' sign or the "-₹ " marker removed, and other text goes to
                                    ' column 5.
                                    If Amount1.Contains("-") Then
                                        If Amount1.Contains("=") Then
                                            Dim s1() As String = Amount1.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Amount1.Contains("=") Then
                                            Dim s2() As String = Amount1.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                        End If
                                    End If

                                Else
                                    ' A further ledger entry appends its own row carrying
                                    ' date, type, number and party.
                                    Try
                                        M_DGV_DisplayExt.Refresh()
                                        M_DGV_DisplayExt.ColumnCount = 31
                                    Catch ex As Exception

                                    End Try
                                    ' The row is appended before the reads below, so an entry
                                    ' whose LEDGERNAME fails still takes a row that carries this
                                    ' match's voucher columns.
                                    M_DGV_DisplayExt.Rows.Add()

                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = u
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                                    Dim LedName1 = ""
                                    Dim Amount1 = ""
                                    Try
                                        LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                    ' Same amount split for each further ledger entry.
                                    If Amount1.Contains("-") Then
                                        If Amount1.Contains("=") Then
                                            Dim s1() As String = Amount1.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Amount1.Contains("=") Then
                                            Dim s2() As String = Amount1.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                        End If
                                    End If

                                End If

                                ' icount carries into the ALLLEDGERENTRIES pass and the
                                ' inventory pass of the same match.
                                icount = icount + 1
                            Next
                            ' An uncaught failure in the ALLLEDGERENTRIES pass ends it for
                            ' this match only. The inventory pass below still runs.
                            Try
                                ' Only direct ALLLEDGERENTRIES.LIST children of the voucher are
                                ' matched, and they are read again for each match of the same
                                ' voucher.
                                Dim allLedlist As XmlNodeList = xx.SelectNodes("ALLLEDGERENTRIES.LIST")
                                '==From the vouchers posted through APIs are self balanced by default. 
                                ' See that Group A and Group B have two different options for populating Cost Centre/Category. 
                                ' The ID of Group A = 'categoryallocations' and the ID for Group B= 'costcentreallocations'.

                                For Each ledAcc As XmlNode In allLedlist
                                    ' icount at 0 here means this match had no LEDGERENTRIES
                                    ' entry, so the header row takes this ledger.
                                    If icount = 0 Then
                                        Dim LedName1 = ""
                                        Dim Amount1 = ""
                                        Try
                                            LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                        If Amount1.Contains("-") Then
                                            If Amount1.Contains("=") Then
                                                Dim s1() As String = Amount1.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                            End If
                                        Else
                                            If Amount1.Contains("=") Then
                                                Dim s2() As String = Amount1.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                            End If
                                        End If

                                        Dim s As String = Nothing
                                        Try
                                            s = ledAcc.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try

                                        ' Cost-centre cells follow the same check box and
                                        ' DB_DisplayResults rules as the All branch.
                                        If M_Chk_CostCentre1.Checked = True Then
                                            If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then

                                                Dim CC_Categrories = ledAcc.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim category_count As Integer = 0
                                                category_count = CC_Categrories.Count
                                                ' In Row-Wise mode, a header-row ledger without
                                                ' categories empties cells 0 to 29 of the header
                                                ' row, narration included.
                                                If category_count = 0 Then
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
                                                    ' Same counters as in the All branch. k restarts per
                                                    ' category, and k1 tracks the rows from the ledger's
                                                    ' first row to the bottom.
                                                    Dim k As Integer = 0
                                                    Dim k1 As Integer = 0
                                                    Dim t1 As Integer = 0
                                                    ' Categories map to the four names in Ary_ListOfCC,
                                                    ' giving cells 8, 12, 16 or 20 onward. Unmatched
                                                    ' categories add nothing.
                                                    For Each ast As XmlNode In CC_Categrories
                                                        CostCentre_Category = "" : CostCentre_Name = "" : CostCentre_Amount = ""
                                                        k = 0
                                                        Dim Cusot_CC1 As String = Nothing, cust_CC_2 As String = Nothing, Cust_CC_3 As String = Nothing, Cust_CC_4 As String = Nothing
                                                        ' Missing list positions leave the matching name as
                                                        ' Nothing, which VB compares as "".
                                                        Try
                                                            Cusot_CC1 = Ary_ListOfCC(0)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            cust_CC_2 = Ary_ListOfCC(1)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Cust_CC_3 = Ary_ListOfCC(2)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Cust_CC_4 = Ary_ListOfCC(3)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            ' Two or more rows already in the block: write
                                                            ' RowCount - k1 rows up so the category lines up
                                                            ' with the ledger's first row.
                                                            If k1 > 1 Then
                                                                CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If CostCentre_Category = Cusot_CC1 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            ' Only the first centre of each category reuses a
                                                                            ' row; each later centre appends one at the bottom.
                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim t As Integer = 0
                                                                            ' Example: the ledger row is L, RowCount is L + 3
                                                                            ' and k1 is 3. The first centre writes L, and after
                                                                            ' one append the second centre writes L + 1.
                                                                            t = k1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(8).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(9).Value = CostCentre_Name

                                                                            ' Same sign rule for centre amounts: the group's
                                                                            ' third cell takes minus text, and the fourth takes
                                                                            ' the rest.
                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(11).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = cust_CC_2 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim t As Integer = 0
                                                                            t = k1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(12).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(13).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(14).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(14).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(15).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(15).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = Cust_CC_3 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim t As Integer = 0
                                                                            t = k1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(16).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(17).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(18).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(18).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(19).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(19).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = Cust_CC_4 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim t As Integer = 0
                                                                            t = k1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(20).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(21).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(22).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(22).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(23).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(23).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try

                                                            Else
                                                                ' k1 at 0 or 1: write to the current last row,
                                                                ' which is the ledger row only while k1 is 0 or 1.
                                                                CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If CostCentre_Category = Cusot_CC1 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' RowCount - 1 follows each appended row, so each
                                                                            ' later centre lands one row further down.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = cust_CC_2 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = Cust_CC_3 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = Cust_CC_4 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If

                                                                Catch ex As Exception

                                                                End Try
                                                            End If

                                                        Catch ex As Exception

                                                        End Try

                                                        ' The first category sets k1 to its centre count,
                                                        ' and later categories add k - 1. A category that
                                                        ' wrote nothing leaves k1 as it was.
                                                        If k1 = 0 Then
                                                            k1 = k
                                                        ElseIf k > 0 Then
                                                            k1 = k1 + k - 1
                                                        End If

                                                        t1 = t1 + 4
                                                    Next
                                                End If

                                            ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then

                                                Dim CC_Categrories = ledAcc.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim category_count As Integer = 0
                                                category_count = CC_Categrories.Count
                                                ' Flags for the next voucher's blanking step: "1"
                                                ' for a ledger without categories, "0" otherwise.
                                                If Rb_Monthly_CCVouchers.Checked = True Then
                                                    ' Flags from every match of this voucher land in the
                                                    ' same list. One copy with a category therefore
                                                    ' keeps all copies from being emptied.
                                                    If category_count = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If

                                                ' One counter across all categories of this ledger.
                                                ' Only its first centre shares the ledger row.
                                                Dim BK1 As Integer = 0
                                                For Each ast As XmlNode In CC_Categrories
                                                    CostCentre_Category = "" : CostCentre_Name = "" : CostCentre_Amount = ""
                                                    ' An unreadable CATEGORY, NAME or AMOUNT throws out
                                                    ' of the ALLLEDGERENTRIES pass for the rest of this
                                                    ' match.
                                                    CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText

                                                    Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                    For Each cost_ As XmlNode In CC_List
                                                        CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                        CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                        If BK1 = 0 Then

                                                        Else
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If

                                                        ' Every category shares cells 8 to 11 in Column-Wise
                                                        ' mode.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCentre_Category
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name

                                                        If CostCentre_Amount.Contains("-") Then
                                                            If CostCentre_Amount.Contains("=") Then
                                                                Dim s1() As String = CostCentre_Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                            End If
                                                        Else
                                                            If CostCentre_Amount.Contains("=") Then
                                                                Dim s2() As String = CostCentre_Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                            End If
                                                        End If
                                                        BK1 = BK1 + 1
                                                    Next

                                                    ' Overwritten per category, so after the pass these
                                                    ' hold the type and number of the last matched
                                                    ' voucher that had a category.
                                                    Previous_VoucherType = vchtype
                                                    Previous_VoucherNumber = vNo
                                                Next
                                            End If
                                        End If

                                    Else
                                        ' A later ALLLEDGERENTRIES entry gets a new row, and
                                        ' its cost-centre block starts on that row.
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31
                                        Catch ex As Exception

                                        End Try

                                        ' This appended row is the one that both the Row-Wise
                                        ' emptying and the cost-centre block below address as
                                        ' RowCount - 1.
                                        M_DGV_DisplayExt.Rows.Add()

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = u
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                                        Dim LedName1 = ""
                                        Dim Amount1 = ""
                                        Try
                                            LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1

                                        ' Same split of the amount by sign into column 4 or
                                        ' column 5.
                                        If Amount1.Contains("-") Then
                                            If Amount1.Contains("=") Then
                                                Dim s1() As String = Amount1.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                            End If
                                        Else
                                            If Amount1.Contains("=") Then
                                                Dim s2() As String = Amount1.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                            End If
                                        End If

                                        Dim s As String = Nothing
                                        Try
                                            s = ledAcc.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try

                                        If M_Chk_CostCentre1.Checked = True Then
                                            If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then

                                                Dim CC_Categrories = ledAcc.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim category_count As Integer = 0
                                                category_count = CC_Categrories.Count
                                                ' Only this ledger's appended row is emptied. The
                                                ' header row of the match keeps its values.
                                                If category_count = 0 Then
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
                                                    ' Counters start afresh for this ledger's block,
                                                    ' which begins on its own appended row.
                                                    Dim k As Integer = 0
                                                    Dim k1 As Integer = 0
                                                    Dim t1 As Integer = 0
                                                    For Each ast As XmlNode In CC_Categrories
                                                        CostCentre_Category = "" : CostCentre_Name = "" : CostCentre_Amount = ""
                                                        k = 0
                                                        Dim Cusot_CC1 As String = Nothing, cust_CC_2 As String = Nothing, Cust_CC_3 As String = Nothing, Cust_CC_4 As String = Nothing
                                                        Try
                                                            Cusot_CC1 = Ary_ListOfCC(0)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            cust_CC_2 = Ary_ListOfCC(1)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Cust_CC_3 = Ary_ListOfCC(2)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Cust_CC_4 = Ary_ListOfCC(3)
                                                        Catch ex As Exception

                                                        End Try

                                                        Try
                                                            ' Same alignment rule: with k1 above 1, writes are
                                                            ' placed RowCount - k1 rows up.
                                                            If k1 > 1 Then
                                                                CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If CostCentre_Category = Cusot_CC1 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            ' t is held at k1's value from before this category
                                                                            ' for all of its centres.
                                                                            Dim t As Integer = 0
                                                                            t = k1

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(8).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(9).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(11).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = cust_CC_2 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim t As Integer = 0
                                                                            t = k1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(12).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(13).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(14).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(14).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(15).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(15).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = Cust_CC_3 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim t As Integer = 0
                                                                            t = k1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(16).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(17).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(18).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(18).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(19).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(19).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = Cust_CC_4 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim t As Integer = 0
                                                                            t = k1

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(20).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(21).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(22).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(22).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(23).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - t).Cells(23).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try
                                                            Else
                                                                ' k1 at 1 or less: writes go to the bottom row and
                                                                ' further centres append below it.
                                                                CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If CostCentre_Category = Cusot_CC1 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                                                End If
                                                                            End If

                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = cust_CC_2 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = Cust_CC_3 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf CostCentre_Category = Cust_CC_4 Then
                                                                        Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each cost_ As XmlNode In CC_List
                                                                            CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                                            CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                                            If k = 0 Then

                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = CostCentre_Category
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CostCentre_Name

                                                                            If CostCentre_Amount.Contains("-") Then
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s1() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = s1(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = CostCentre_Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostCentre_Amount.Contains("=") Then
                                                                                    Dim s2() As String = CostCentre_Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = s2(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = CostCentre_Amount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try
                                                            End If

                                                        Catch ex As Exception

                                                        End Try

                                                        ' Same k1 update as in every Row-Wise block: the
                                                        ' first category sets its count, and later ones with
                                                        ' centres add k - 1.
                                                        If k1 = 0 Then
                                                            k1 = k
                                                        ElseIf k > 0 Then
                                                            k1 = k1 + k - 1
                                                        End If
                                                        t1 = t1 + 4
                                                    Next
                                                End If

                                            ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then

                                                Dim CC_Categrories = ledAcc.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim category_count As Integer = 0
                                                category_count = CC_Categrories.Count
                                                ' Each later ledger adds its own flag, so the flag
                                                ' count equals the ALLLEDGERENTRIES ledgers of this
                                                ' match seen in Column-Wise mode.
                                                If Rb_Monthly_CCVouchers.Checked = True Then
                                                    If category_count = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If

                                                ' The counter restarts for this ledger, so its first
                                                ' centre writes into this ledger's row.
                                                Dim BK1 As Integer = 0
                                                For Each ast As XmlNode In CC_Categrories
                                                    CostCentre_Category = "" : CostCentre_Name = "" : CostCentre_Amount = ""
                                                    CostCentre_Category = ast.SelectSingleNode("CATEGORY").InnerText

                                                    Dim CC_List = ast.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                    For Each cost_ As XmlNode In CC_List

                                                        CostCentre_Name = cost_.SelectSingleNode("NAME").InnerText
                                                        CostCentre_Amount = cost_.SelectSingleNode("AMOUNT").InnerText

                                                        If BK1 = 0 Then

                                                        Else
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If

                                                        ' Category, centre name and amounts share cells 8 to
                                                        ' 11 for every category.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCentre_Category
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name

                                                        If CostCentre_Amount.Contains("-") Then
                                                            If CostCentre_Amount.Contains("=") Then
                                                                Dim s1() As String = CostCentre_Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = s1(1).Replace("-₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                            End If
                                                        Else
                                                            If CostCentre_Amount.Contains("=") Then
                                                                Dim s2() As String = CostCentre_Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = s2(1).Replace(" ₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                            End If
                                                        End If

                                                        BK1 = BK1 + 1
                                                    Next

                                                    Previous_VoucherType = vchtype
                                                    ' Set only when a category's centre loop finishes.
                                                    ' After the whole import these hold the type and
                                                    ' number of the last voucher, in reply order, that
                                                    ' got that far in Column-Wise mode.
                                                    Previous_VoucherNumber = vNo
                                                Next
                                            End If
                                        End If
                                    End If

                                    ' Raised for every ALLLEDGERENTRIES entry, so the
                                    ' inventory pass below appends rows unless no entry was
                                    ' found.
                                    icount = icount + 1
                                Next

                            Catch ex As Exception

                            End Try
                            Try
                                ' Inventory accounting allocations of this match, read without
                                ' their cost centres and with the same sign rule for amounts.
                                Dim AllCACStockAccList As XmlNodeList = xx.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                ' The allocations are selected again for each match, so a voucher
                                ' matched twice shows the same allocation rows in both copies.
                                For Each ledAcc As XmlNode In AllCACStockAccList

                                    ' Reuses the header row only when this match had no ledger
                                    ' entries under either tag.
                                    If icount = 0 Then
                                        Dim LedName1 = ""
                                        Dim Amount1 = ""
                                        Try
                                            LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                        ' Same split: minus text goes to column 4 with the
                                        ' sign removed, and other text goes to column 5.
                                        If Amount1.Contains("-") Then
                                            If Amount1.Contains("=") Then
                                                Dim s1() As String = Amount1.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                            End If
                                        Else
                                            If Amount1.Contains("=") Then
                                                Dim s2() As String = Amount1.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                            End If
                                        End If

                                    Else
                                        ' Each further allocation appends a row that repeats
                                        ' date, type, number and party.
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31
                                        Catch ex As Exception

                                        End Try
                                        M_DGV_DisplayExt.Rows.Add()

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = u
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vchtype
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                                        Dim LedName1 = ""
                                        Dim Amount1 = ""
                                        Try
                                            LedName1 = ledAcc.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount1 = ledAcc.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                        ' Same sign-to-column rule for each further
                                        ' allocation.
                                        If Amount1.Contains("-") Then
                                            If Amount1.Contains("=") Then
                                                Dim s1() As String = Amount1.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = s1(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                            End If
                                        Else
                                            If Amount1.Contains("=") Then
                                                Dim s2() As String = Amount1.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = s2(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount1
                                            End If
                                        End If
                                    End If

                                    ' Counts allocation rows, so only the first entry of the
                                    ' whole match can share the header row.
                                    icount = icount + 1
                                Next
                            Catch ex As Exception

                            End Try

                        End If
                    Next

                Next
                ' The last voucher has no following voucher to run the check above, so
                ' it is checked here.
                If Ary_TransWithoutCC_Month.Count > 0 AndAlso Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' Here Prev_FirstRow is the row count taken before the last voucher's filter
                    ' loop, so the range covers every copy that voucher wrote. A last voucher with
                    ' no match, or an Attendance one, leaves an empty list, and nothing is
                    ' emptied.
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
