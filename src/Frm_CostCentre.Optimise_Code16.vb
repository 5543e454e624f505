' Turns one XML voucher response into rows of M_DGV_DisplayExt. It lists either every voucher
' except Attendance ones, or only the vouchers whose type matches a checked item. The text in
' responseFromTallyServer is cleaned and parsed. Each VOUCHER node then yields a header row,
' followed by rows for its LEDGERENTRIES, ALLLEDGERENTRIES and inventory accounting allocations,
' and LedCounter decides which entry shares the header row. Cost-centre cells are written only for
' ALLLEDGERENTRIES; DB_DisplayResults sets their layout, and in Row-Wise so do the names in
' Ary_ListOfCC. Ary_TransWithoutCC_Month carries flags from one voucher to the next: they are
' gathered while a voucher is written and acted on when the next voucher starts, and once more
' after the last one.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml
Imports System.Management

Imports T_CAAT.ModFunctions
Imports T_CAAT.GlobalVariable
Imports T_CAAT.GlobalVariable1
Imports T_CAAT.ModuleCalculation

Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_Tab
Imports WINCER_GRD.GridAppearance
Imports WINCER_PF.DatabaseConn
Imports WINCER_PF.XMLDataExtract
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form
#Region "Code_Optimise"
    ''' <summary>
    ''' Fills M_DGV_DisplayExt from the XML in responseFromTallyServer, one group of rows per
    ''' voucher. Column layout: 0 date, 1 ledger, 2 voucher type, 3 voucher number, 4 amount whose
    ''' text had a minus sign, 5 other amount, 6 party, 7 narration. Columns 8-11, 12-15, 16-19 and
    ''' 20-23 hold four cost-category groups (category, centre, minus amount, other amount). Rows
    ''' are only appended or overwritten, never removed, so earlier contents of the grid stay above
    ''' the new rows. Exceptions are caught and dropped throughout, so bad input shows up as empty
    ''' cells or missing rows rather than an error.
    ''' </summary>
    Private Sub Optimise_Code16()
        ' Only one of the two radio buttons is acted on. With neither checked, the method returns
        ' without touching the grid.
        If M_Rb_Ext_All.Checked = True Then
            ' The Replace result is stored back into responseFromTallyServer, so the field itself
            ' changes and any later reader of it sees the cleaned text.
            Try
                ' XML 1.0 forbids character 5 anywhere in a document, even as a character
                ' reference, so XmlDocument would reject the response while it is present.
                ' Replacing it with a space lets the direct parse below succeed. If
                ' responseFromTallyServer is Nothing, Replace throws and the Catch leaves it
                ' unchanged.
                responseFromTallyServer = responseFromTallyServer.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try

            ' One Try spans parsing, every voucher and the final check. An exception that escapes
            ' the inner handlers ends the method, and the rows already added stay.
            Try
                ' A new XmlDocument is built on every call, so no parsed content carries over from
                ' an earlier response.
                Dim doc As XmlDocument = New XmlDocument()
                ' Only a failure of this first Load leads to the file fallback; errors after
                ' parsing never trigger it.
                Try
                    ' Parsing straight from the string needs no file access when the response is
                    ' well formed.
                    doc.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' On a parse failure the response is passed to GetNewXMLFile, and the document
                    ' is read from a fixed file under pfFolderPath instead. If that second Load
                    ' throws, the exception reaches the outer Catch and the method ends without
                    ' adding rows.
                    GetNewXMLFile(responseFromTallyServer)
                    ' Load with a string argument reads from a path, built here by plain
                    ' concatenation of pfFolderPath and a fixed relative part.
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' Declared here because the For Each below reuses this variable instead of
                ' declaring its own.
                Dim node As XmlNode
                ' The path starts with "/", so it is evaluated from the document root whatever the
                ' context node is. A response whose elements are not nested exactly as
                ' ENVELOPE/BODY/DATA/COLLECTION/VOUCHER yields an empty list and adds nothing.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' Each voucher first gets one header row with date, type, number, party and
                ' narration. Its first ledger entry of any kind is written into that same row;
                ' each further entry gets a row of its own.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Prev_FirstRow starts at the grid's current row count. On the first voucher the
                ' blanking step therefore counts zero rows, even if Ary_TransWithoutCC_Month still
                ' holds flags from an earlier call.
                For Each node In nodes
                    ' This Try guards only the blanking. A failure there leaves part of the
                    ' previous voucher blanked, and the current voucher is still written.
                    Try
                        ' Ary_TransWithoutCC_Month still holds the previous voucher's flags at
                        ' this point, because it is cleared only further down. All of that
                        ' voucher's rows are blanked unless at least one flag is "0". Example:
                        ' flags "1","1" blank its rows, "1","0" blank nothing, and an empty list
                        ' blanks nothing.
                        If Ary_TransWithoutCC_Month.Contains("0") Then
                        Else
                            ' Flags are only added in Column-Wise mode with Rb_Monthly_CCVouchers
                            ' checked. In every other mode the list stays empty and this loop
                            ' never runs.
                            Dim TransWithoutCC_Count As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                            ' Example: Prev_FirstRow 10 and RowCount 13 give a count of 3, so k =
                            ' 1, 2 and 3 clear rows 12, 11 and 10, which are the previous
                            ' voucher's rows.
                            For k = 1 To TransWithoutCC_Count
                                ' k starts at 1, so RowCount - k is the last row on the first
                                ' pass. Cells are emptied rather than rows deleted, which keeps
                                ' RowCount and every later RowCount-based index unchanged.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(0).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(6).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(7).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(8).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(9).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(10).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(11).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(12).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(13).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(14).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(15).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(16).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(17).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(18).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(19).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(20).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(21).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(22).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(23).Value = ""
                                ' Columns 24 to 29 are cleared too, though this method writes
                                ' nothing beyond column 23; column 30 is left as it is.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(28).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(29).Value = ""
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    ' Per-voucher values start empty, so a node missing from the XML shows as an
                    ' empty cell rather than text carried over from the previous voucher.
                    Dim tdate As String = ""
                    Dim voucherType As String = ""
                    Dim vchNo As String = ""
                    Dim partyName As String = ""
                    Dim NarrationValue As String = Nothing
                    ' ProperDate stays Nothing when DATE is missing or has fewer than eight
                    ' characters, and every row of the voucher then gets Nothing in column 0.
                    Dim ProperDate As String = Nothing
                    Dim ProperCC_Month As String = Nothing
                    Dim CostCategory As String = Nothing
                    Dim CostCentre As String = Nothing
                    Dim CostAmount As String = Nothing
                    Dim defaultCurrency As String = Nothing
                    ' The starting value "NO" never equals "yes" ignoring case, so when ISOPTIONAL
                    ' is not read the voucher number gets no prefix.
                    Dim currencyValue As String = "NO"

                    ' This must run after the blanking above and before any ledger is read, so
                    ' that the flags gathered below describe only the current voucher. It also
                    ' runs before the Attendance check, so a skipped voucher leaves the list empty
                    ' for the next one.
                    Ary_TransWithoutCC_Month.Clear()
                    ' The four header reads share this Try in the order DATE, VOUCHERTYPENAME,
                    ' VOUCHERNUMBER, ISOPTIONAL. The first missing element decides which of the
                    ' later fields stay at their start values.
                    Try
                        ' A missing DATE or VOUCHERTYPENAME throws NullReferenceException on
                        ' InnerText and jumps to the Catch. VOUCHERNUMBER and ISOPTIONAL are then
                        ' not read, and those fields stay empty. An element that is present but
                        ' empty gives "", never Nothing.
                        tdate = node.SelectSingleNode("DATE").InnerText
                        ' voucherType goes into column 2 of every row of the voucher and is also
                        ' the value the Attendance test compares.
                        voucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        ' Continue For inside this Try leaves the voucher before any row exists
                        ' for it, because the header row is only added further down.
                        Try
                            ' Vouchers of type "Attendance" produce no rows at all. Continue For
                            ' moves to the next voucher node, which is the innermost For at this
                            ' point. The comparison is exact and case-sensitive.
                            If voucherType = "Attendance" Then
                                Continue For
                            End If
                        Catch ex As Exception
                        End Try

                        ' vchNo is set before ISOPTIONAL is read, so a missing ISOPTIONAL still
                        ' leaves the number in place.
                        vchNo = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        ' ISOPTIONAL is consulted only for the prefix; its text is not shown
                        ' anywhere.
                        currencyValue = node.SelectSingleNode("ISOPTIONAL").InnerText
                        ' The comparison ignores case, so "Yes", "YES" and "yes" all mark the
                        ' voucher. The prefix has no separating space: voucher 12 shows as
                        ' "(Optional)12".
                        If LCase(currencyValue) = LCase("Yes") Then
                            ' The prefix is applied before any row is written, so every row of
                            ' this voucher, not only the header row, shows the prefixed number.
                            vchNo = "(Optional)" & vchNo
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        ' PARTYNAME and NARRATION are optional. Without them the party cell gets
                        ' "" and the narration cell gets Nothing.
                        partyName = node.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    ' NARRATION has its own Try, so a missing party does not stop the narration
                    ' from being read.
                    Try
                        ' InnerText joins the text of all descendants, so any markup inside
                        ' NARRATION is flattened into one string.
                        NarrationValue = node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    ' Both paths of this Try build the same text. An exception in the Try part
                    ' only makes the Catch run the same expression again; an exception raised
                    ' inside the Catch is not handled here.
                    Try
                        ' The length check keeps Substring from reading past the end; anything
                        ' shorter than eight characters is simply not shown as a date.
                        If Not tdate Is Nothing AndAlso tdate.Length >= 8 Then
                            ' The CDate result is overwritten on the next line, so this conversion
                            ' only decides whether control goes to the Catch. CDate parses the
                            ' day/month/year text by the current culture.
                            ProperDate = CStr(CDate(tdate.Substring(6, 2) & "/" & tdate.Substring(4, 2) & "/" & tdate.Substring(0, 4)))
                            ' DATE is read by position as yyyyMMdd: characters 0-3 are the year,
                            ' 4-5 the month and 6-7 the day. The shown text is the day, the month
                            ' text getMonthName returns for the two month digits, and the year,
                            ' separated by single spaces.
                            ProperDate = tdate.Substring(6, 2) & " " & getMonthName(tdate.Substring(4, 2)) & " " & tdate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' Same text as the Try path. A DATE shorter than eight characters, or a
                        ' missing DATE, never reaches here.
                        ProperDate = tdate.Substring(6, 2) & " " & getMonthName(tdate.Substring(4, 2)) & " " & tdate.Substring(0, 4)
                    End Try

                    ' A Refresh and ColumnCount pair precedes every Rows.Add that starts a voucher
                    ' or ledger row; the rows appended for extra cost centres skip it.
                    Try
                        M_DGV_DisplayExt.Refresh()
                        ' Setting ColumnCount adds or removes columns so that indexes 0 to 30
                        ' exist, which every Cells(n) below needs. On a data-bound grid the setter
                        ' throws InvalidOperationException; the Catch lets the row be added with
                        ' whatever columns exist. Refresh only repaints.
                        M_DGV_DisplayExt.ColumnCount = 31
                    Catch ex As Exception

                    End Try
                    ' This is the voucher's header row. RowCount - 1 addresses the row just added
                    ' only while the grid has no new-row placeholder. With AllowUserToAddRows on,
                    ' Rows.Add inserts above the placeholder, and RowCount - 1 then points at the
                    ' placeholder instead.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' The new row starts with empty cells. Columns 1, 4 and 5 are filled by the
                    ' first ledger entry found below, and stay empty if the voucher has none.
                    M_DGV_DisplayExt.Rows.Add()
                    ' RowCount - 1 is evaluated again for every cell; nothing between these writes
                    ' adds a row, so they all hit the same row.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ProperDate
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = voucherType
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchNo
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName
                    ' Narration goes only on the header row. Later rows of the same voucher leave
                    ' column 7 empty.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = NarrationValue

                    ' LEDGERENTRIES.LIST entries show only ledger name and amount. Cost categories
                    ' are read only from ALLLEDGERENTRIES.LIST below.
                    Dim rows As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                    ' LedCounter is shared by the LEDGERENTRIES, ALLLEDGERENTRIES and
                    ' inventory-allocation loops of this voucher. Only the first entry found in
                    ' any of them is written into the header row.
                    Dim LedCounter As Integer = 0
                    ' LedName and LedAmount are shared by the three entry loops below and
                    ' reassigned before each use, so no value passes from one entry to the next.
                    Dim LedName As String
                    Dim LedAmount As String

                    ' Entries are read in document order. With none, control goes on to
                    ' ALLLEDGERENTRIES with LedCounter still 0.
                    For Each row As XmlNode In rows
                        If LedCounter = 0 Then
                            ' Reset before the read so that a missing node leaves "" instead of
                            ' the previous entry's text. A missing LEDGERNAME also skips the
                            ' AMOUNT read. A missing AMOUNT gives "", which has no minus sign, so
                            ' an empty value lands in column 5.
                            LedName = ""
                            LedAmount = ""
                            Try
                                LedName = row.SelectSingleNode("LEDGERNAME").InnerText
                                LedAmount = row.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            ' Column 1 is written whether or not the reads succeeded, so a failed
                            ' read shows as an empty ledger name rather than a cell left Nothing.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                            ' Any "-" anywhere in the text sends the amount to column 4; all other
                            ' text goes to column 5.
                            If LedAmount.Contains("-") Then
                                ' Inside the minus branch, "=" decides between keeping only the
                                ' part after it and stripping every minus from the whole text.
                                If LedAmount.Contains("=") Then
                                    ' Splitting on "=" gives at least two parts here, so index 1
                                    ' always exists. Only the part after the first "=" is kept;
                                    ' text before it and after any second "=" is dropped. Example:
                                    ' "x=-₹ 250.00" keeps "-₹ 250.00", shown as "250.00".
                                    Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                    ' A minus not followed by ₹ and a space survives this branch:
                                    ' "x=-500.00" shows "-500.00" in column 4.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                Else
                                    ' Removes every minus sign, not just a leading one. Example:
                                    ' "-1500.00" becomes "1500.00".
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                End If
                            Else
                                ' Text without any minus reaches this test. The split-and-keep
                                ' rule is the same as in the minus branch, but the result lands in
                                ' column 5.
                                If LedAmount.Contains("=") Then
                                    ' Example: "a= ₹ 40=b" splits into "a", " ₹ 40" and "b"; only
                                    ' " ₹ 40" is kept, shown as "40".
                                    Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                    ' Only the exact sequence space, ₹, space is removed, so the
                                    ' symbol stays unless it has a space on each side. Example:
                                    ' "x= ₹ 250.00" keeps " ₹ 250.00", shown as "250.00".
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                Else
                                    ' Without "=", the text is shown unchanged.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                End If
                            End If
                        Else
                            ' From the second entry on, a fresh row is appended instead; the
                            ' header row keeps what the first entry wrote.
                            Try
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try
                            ' Each further ledger entry repeats date, type, number and party on
                            ' its own row. Narration is not repeated.
                            M_DGV_DisplayExt.Rows.Add()
                            ' Column 7 of this row is not written, so it keeps the value the new
                            ' cell had after Rows.Add.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ProperDate
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = voucherType
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchNo
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName

                            ' The same reset-then-read pattern as in the first branch, now filling
                            ' the row just appended.
                            LedName = ""
                            LedAmount = ""
                            Try
                                LedName = row.SelectSingleNode("LEDGERNAME").InnerText
                                LedAmount = row.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception
                            End Try
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                            ' These amount rules are repeated in every entry and cost-centre loop
                            ' of the method. A change to how amounts are shown has to be made in
                            ' each copy for columns 4, 5 and the category amount columns to stay
                            ' consistent.
                            If LedAmount.Contains("-") Then
                                If LedAmount.Contains("=") Then
                                    Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                Else
                                    ' Example: "1-2" has no "=", so every minus is removed and
                                    ' "12" is shown in column 4.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                End If
                            Else
                                If LedAmount.Contains("=") Then
                                    Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                End If
                            End If
                        End If

                        ' Incremented after the row is written, so only the first entry sees 0.
                        LedCounter = LedCounter + 1
                    Next

                    ' This Try surrounds the whole ALLLEDGERENTRIES loop. An exception not caught
                    ' further in ends the remaining entries of this voucher, while the inventory
                    ' loop below has its own Try and still runs.
                    Try
                        ' Entries here may carry cost-category allocations. The category columns
                        ' are filled only for these entries, and only when M_Chk_CostCentre1 is
                        ' checked.
                        Dim rows1 As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                        ' Each entry is handled in two parts: first its ledger row, then, with
                        ' M_Chk_CostCentre1 checked, its cost-centre cells.
                        For Each row1 As XmlNode In rows1
                            ' As above, the first entry of the voucher fills the header row
                            ' instead of adding one.
                            If LedCounter = 0 Then
                                LedName = ""
                                LedAmount = ""
                                Try
                                    LedName = row1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAmount = row1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                If LedAmount.Contains("-") Then
                                    If LedAmount.Contains("=") Then
                                        Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedAmount.Contains("=") Then
                                        Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                    End If
                                End If
                                ' Leder_Type starts as Nothing each time this branch runs.
                                Dim Leder_Type As String = Nothing
                                Try
                                    ' SelectSingleNode returns the first match, so with several
                                    ' BANKALLOCATIONS.LIST children only the first one's
                                    ' TRANSACTIONTYPE is read; a missing node leaves Nothing.
                                    Leder_Type = row1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception
                                End Try

                                ' With the box unchecked, the ledger row is written and
                                ' CATEGORYALLOCATIONS are ignored.
                                If M_Chk_CostCentre1.Checked = True Then
                                    ' DB_DisplayResults is compared exactly. Any value other than
                                    ' "Row-Wise" or "Column-Wise" leaves the category columns
                                    ' empty.
                                    If DB_DisplayResults = "Row-Wise" Then
                                        ' Only CATEGORYALLOCATIONS.LIST elements directly under
                                        ' this ledger entry are counted and read.
                                        Dim rows2 As XmlNodeList = row1.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                        ' This RowCount is a local count of category allocations.
                                        ' It is unrelated to the grid's row count, which the code
                                        ' always writes as M_DGV_DisplayExt.RowCount.
                                        Dim RowCount As Integer = 0
                                        RowCount = rows2.Count
                                        ' A ledger with no category allocations has its row
                                        ' blanked rather than removed. In this path that row is
                                        ' the voucher's header row, so date, type, number, party
                                        ' and narration are cleared as well.
                                        If RowCount = 0 Then
                                            ' The blanked row still counts in the grid, so later
                                            ' entries of this voucher are added below an empty
                                            ' line.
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
                                            ' Row-Wise gives each recognised category its own
                                            ' four-column group, so the centres of different
                                            ' categories share rows. RowCount_Actual counts the
                                            ' centres written for the current category.
                                            ' Max_RowCount_Actual tracks how many rows the ledger
                                            ' spans so far.
                                            Dim PrintCount As Integer = 0
                                            Dim RowCount_Actual As Integer = 0
                                            ' Starting at 0 sends the first category through the
                                            ' branch that writes at RowCount - 1.
                                            Dim Max_RowCount_Actual As Integer = 0
                                            ' Categories are taken in document order, and the
                                            ' first one that writes a centre fixes the span later
                                            ' categories are aligned to.
                                            For Each row2 As XmlNode In rows2
                                                ' Reset per category, so a failed CATEGORY read
                                                ' leaves "" rather than the previous category's
                                                ' name.
                                                CostCategory = ""
                                                CostCentre = ""
                                                CostAmount = ""

                                                ' Reset for each category, so the first centre of
                                                ' every category writes to an existing row instead
                                                ' of appending one.
                                                RowCount_Actual = 0
                                                Dim Bef_THROUGH_BILLS As String = Nothing
                                                Dim Bef_THROUGH_PAYMENTS As String = Nothing
                                                Dim Bef_THROUGH_DEBITNOTES As String = Nothing
                                                Dim Bef_THROUGH_JOURNALS As String = Nothing

                                                ' Ary_ListOfCC entries 0 to 3 decide which category
                                                ' goes to columns 8-11, 12-15, 16-19 and 20-23. They
                                                ' are read again for every category. An entry the
                                                ' list lacks stays Nothing, and a category matching
                                                ' none of the four is not shown.
                                                Try
                                                    Bef_THROUGH_BILLS = Ary_ListOfCC.Item(0)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Bef_THROUGH_PAYMENTS = Ary_ListOfCC.Item(1)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Bef_THROUGH_DEBITNOTES = Ary_ListOfCC.Item(2)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Bef_THROUGH_JOURNALS = Ary_ListOfCC.Item(3)
                                                Catch ex As Exception
                                                End Try
                                                ' An exception anywhere in this Try still lets the
                                                ' span update below run, with RowCount_Actual
                                                ' holding the centres written before it.
                                                Try
                                                    ' Once the ledger spans more than one row, each
                                                    ' category is written relative to the ledger row
                                                    ' through R_Count rather than to the current last
                                                    ' row. That keeps the centres of a later category
                                                    ' beside those of the first.
                                                    If Max_RowCount_Actual > 1 Then
                                                        ' A missing CATEGORY throws and is caught by the
                                                        ' surrounding Try, so this category is skipped and
                                                        ' counts as zero centres.
                                                        CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                        ' A failure inside a centre loop, such as a missing
                                                        ' NAME or an index out of range, is absorbed here;
                                                        ' centres written before it stay in the grid.
                                                        Try
                                                            ' VB's = treats Nothing as "", so an entry missing
                                                            ' from Ary_ListOfCC matches a CATEGORY whose text is
                                                            ' empty. If two entries hold the same name, only the
                                                            ' first matching group is filled.
                                                            If CostCategory = Bef_THROUGH_BILLS Then
                                                                ' Cost centres are read only from
                                                                ' COSTCENTREALLOCATIONS.LIST elements directly under
                                                                ' this category; a category without them writes
                                                                ' nothing.
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    ' NAME and AMOUNT are read before any row is
                                                                    ' appended, so a missing one stops the category
                                                                    ' without leaving an extra row.
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    ' The first centre of a category reuses a row that
                                                                    ' already exists. Every further centre of the same
                                                                    ' category appends one new row before writing.
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        ' Rows appended for extra centres get no Refresh or
                                                                        ' ColumnCount step and no date, type, number or
                                                                        ' party; only the category columns are filled.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim R_Count As Integer = 0
                                                                    ' R_Count stays equal to Max_RowCount_Actual for the
                                                                    ' whole category, while RowCount grows with every
                                                                    ' appended row, so consecutive centres land on
                                                                    ' consecutive rows. Example: the ledger row is L and
                                                                    ' the first category had 3 centres, so rows L to L+2
                                                                    ' exist and Max is 3. Centre 1 of the next category
                                                                    ' goes to RowCount - 3 = L. Centre 2 first appends
                                                                    ' L+3 and goes to L+1. Centre 3 appends L+4 and goes
                                                                    ' to L+2.
                                                                    R_Count = Max_RowCount_Actual

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(8).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(9).Value = CostCentre
                                                                    ' The same sign rule as the ledger amount applies:
                                                                    ' text with a minus goes to column 10, other text to
                                                                    ' column 11.
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(10).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(11).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    ' Counted after the cells are written; this count
                                                                    ' feeds the span update after the category.
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_PAYMENTS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim R_Count As Integer = 0
                                                                    ' R_Count is the same Max_RowCount_Actual as in the
                                                                    ' first group, so these centres also start on the
                                                                    ' ledger row, beside the other groups.
                                                                    R_Count = Max_RowCount_Actual
                                                                    ' Matches the second Ary_ListOfCC entry; columns 12
                                                                    ' to 15 follow the same layout as 8 to 11.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(12).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(13).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(14).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(14).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(15).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(15).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_DEBITNOTES Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim R_Count As Integer = 0
                                                                    R_Count = Max_RowCount_Actual
                                                                    ' Matches the third Ary_ListOfCC entry; columns 16
                                                                    ' to 19.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(16).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(17).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(18).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(18).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(19).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(19).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_JOURNALS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim R_Count As Integer = 0
                                                                    R_Count = Max_RowCount_Actual
                                                                    ' Matches the fourth Ary_ListOfCC entry; columns 20
                                                                    ' to 23.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(20).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(21).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(22).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(22).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(23).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(23).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Else
                                                        ' With Max_RowCount_Actual at 1 or less, writes
                                                        ' start at the current last row, which is the ledger
                                                        ' row itself.
                                                        CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                        ' The same four-way match as in the branch above;
                                                        ' only the row addressing differs.
                                                        Try
                                                            If CostCategory = Bef_THROUGH_BILLS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                ' Centres are written in document order: the first
                                                                ' onto the ledger row, and each later one onto a row
                                                                ' appended just before it.
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' Writes to the current last row. That is the ledger
                                                                    ' row for the first centre, then each row just
                                                                    ' appended.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_PAYMENTS Then
                                                                ' Example: with Max 0 and a first category that
                                                                ' matches only the second name, its centres fill
                                                                ' columns 12 to 15 starting on the ledger row, and
                                                                ' columns 8 to 11 stay empty there.
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_DEBITNOTES Then
                                                                ' Example: with Max 1 and a category of two centres
                                                                ' that matches the third name, the first centre goes
                                                                ' to columns 16 to 19 of the ledger row and the
                                                                ' second onto a new row below it.
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_JOURNALS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                                ' Max_RowCount_Actual counts the rows this ledger
                                                ' spans, starting at the ledger row. The first
                                                ' category sets it to its own centre count. Each
                                                ' later category adds its count minus one, because
                                                ' its first centre reuses a row that already exists.
                                                ' Example: centres 3 then 3 give 3, then 3 + 3 - 1 =
                                                ' 5, which matches rows L to L+4. A category that
                                                ' writes no centre leaves the value as it was.
                                                If Max_RowCount_Actual = 0 Then
                                                    ' The first category that writes at least one centre
                                                    ' sets the span. A leading category with no match
                                                    ' keeps it 0, so the next one still starts on the
                                                    ' ledger row through RowCount - 1.
                                                    Max_RowCount_Actual = RowCount_Actual
                                                ElseIf RowCount_Actual > 0 Then
                                                    ' Example: counts 1 then 4 give 1, then 1 + 4 - 1 =
                                                    ' 4. The second category still took the RowCount - 1
                                                    ' branch, because Max was not above 1.
                                                    Max_RowCount_Actual = Max_RowCount_Actual + RowCount_Actual - 1
                                                End If
                                                PrintCount = PrintCount + 4
                                            Next
                                        End If
                                    ElseIf DB_DisplayResults = "Column-Wise" Then
                                        ' Column-Wise puts every category into columns 8-11
                                        ' whatever Ary_ListOfCC holds, with one row per cost
                                        ' centre.
                                        Dim rows2 As XmlNodeList = row1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        ' The count is used only to choose the flag below; the
                                        ' loop reads rows2 directly.
                                        Dim RowCount As Integer = 0
                                        RowCount = rows2.Count
                                        ' Adds one flag per ALLLEDGERENTRIES ledger of this
                                        ' voucher: "1" when the ledger has no category allocation,
                                        ' "0" otherwise. At the start of the next voucher, this
                                        ' voucher's last rows are blanked unless a "0" is present.
                                        If Rb_Monthly_CCVouchers.Checked Then
                                            ' An entry with category allocations adds "0" even if
                                            ' none of them has a cost centre, so such a voucher is
                                            ' not blanked.
                                            If RowCount = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        ' Declared outside the category loop and never reset. Only
                                        ' the very first centre of the ledger shares the ledger
                                        ' row; every later centre, in any category, appends a row.
                                        Dim RowCount_Actual As Integer = 0
                                        ' All categories share columns 8 to 11, so centres of a
                                        ' later category go on rows below the earlier ones, never
                                        ' beside them.
                                        For Each row2 As XmlNode In rows2
                                            CostCategory = ""
                                            CostCentre = ""
                                            CostAmount = ""
                                            ' Unlike Row-Wise, a missing CATEGORY, NAME or AMOUNT
                                            ' is not caught per category here. The exception ends
                                            ' the ALLLEDGERENTRIES loop for this voucher through
                                            ' the Catch around it. The inventory allocations below
                                            ' are still read.
                                            CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                            ' A category with no COSTCENTREALLOCATIONS.LIST writes
                                            ' nothing and adds no row.
                                            Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                            For Each row3 As XmlNode In rows3
                                                CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                CostAmount = row3.SelectSingleNode("AMOUNT").InnerText

                                                If RowCount_Actual = 0 Then
                                                Else
                                                    ' Example: two categories with 2 and 3 centres give
                                                    ' five rows for the ledger, its own row plus four
                                                    ' appended ones.
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If

                                                ' The category name is repeated on every centre row,
                                                ' so rows from several categories can be told apart.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCategory
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre
                                                If CostAmount.Contains("-") Then
                                                    If CostAmount.Contains("=") Then
                                                        Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If CostAmount.Contains("=") Then
                                                        Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostAmount
                                                    End If
                                                End If
                                                RowCount_Actual = RowCount_Actual + 1
                                            Next
                                            ' After any ledger with at least one category,
                                            ' Previous_VoucherType and Previous_VoucherNumber hold
                                            ' this voucher's type and number.
                                            Previous_VoucherType = voucherType
                                            ' These two fields are assigned once per category, so
                                            ' a ledger with three categories sets them three times
                                            ' to the same values.
                                            Previous_VoucherNumber = vchNo


                                        Next
                                    End If
                                End If
                            Else
                                ' From the second entry on, the ledger gets a new row that repeats
                                ' the voucher fields except narration. Its categories are handled
                                ' exactly as for the first entry.
                                Try
                                    ' Runs whenever the voucher already has a row from an earlier
                                    ' entry, including a row that came from LEDGERENTRIES.
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try

                                ' This is the ledger row of the entry; the cost-centre writes
                                ' below are placed relative to it.
                                M_DGV_DisplayExt.Rows.Add()
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ProperDate
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = voucherType
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchNo
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName
                                LedName = ""
                                LedAmount = ""
                                Try
                                    LedName = row1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAmount = row1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                If LedAmount.Contains("-") Then
                                    If LedAmount.Contains("=") Then
                                        Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedAmount.Contains("=") Then
                                        Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                    End If
                                End If

                                Dim Leder_Type As String = Nothing
                                Try
                                    Leder_Type = row1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception
                                End Try

                                ' The same three-way choice as for the first entry: box unchecked,
                                ' Row-Wise or Column-Wise.
                                If M_Chk_CostCentre1.Checked = True Then
                                    If DB_DisplayResults = "Row-Wise" Then
                                        Dim rows2 As XmlNodeList = row1.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                        Dim RowCount As Integer = 0
                                        RowCount = rows2.Count
                                        ' In this path the blanked row is the one just added for
                                        ' this ledger. Only that ledger's row is emptied, and the
                                        ' voucher's header row keeps its values.
                                        If RowCount = 0 Then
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
                                            ' Same Row-Wise layout as for the first entry, now
                                            ' starting on the ledger row just added.
                                            Dim PrintCount As Integer = 0
                                            Dim RowCount_Actual As Integer = 0
                                            Dim Max_RowCount_Actual As Integer = 0
                                            ' The span starts at 0 for this ledger, so its
                                            ' categories are placed only on this ledger's own
                                            ' rows, never on the rows of earlier entries above it.
                                            For Each row2 As XmlNode In rows2
                                                CostCategory = ""
                                                CostCentre = ""
                                                CostAmount = ""

                                                ' Reset per category, so each category's first
                                                ' centre reuses an existing row.
                                                RowCount_Actual = 0
                                                Dim Bef_THROUGH_BILLS As String = Nothing
                                                Dim Bef_THROUGH_PAYMENTS As String = Nothing
                                                Dim Bef_THROUGH_DEBITNOTES As String = Nothing
                                                Dim Bef_THROUGH_JOURNALS As String = Nothing

                                                ' Entries 0 to 3 are read again for every category.
                                                ' An entry the list lacks stays Nothing, and that
                                                ' group is then never filled.
                                                Try
                                                    Bef_THROUGH_BILLS = Ary_ListOfCC.Item(0)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Bef_THROUGH_PAYMENTS = Ary_ListOfCC.Item(1)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Bef_THROUGH_DEBITNOTES = Ary_ListOfCC.Item(2)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Bef_THROUGH_JOURNALS = Ary_ListOfCC.Item(3)
                                                Catch ex As Exception
                                                End Try
                                                ' As in the first copy, a failure here skips the
                                                ' category, but the span update after the Try still
                                                ' runs.
                                                Try
                                                    ' Once this ledger spans more than two rows,
                                                    ' positions are computed back from the end through
                                                    ' R_Count.
                                                    If Max_RowCount_Actual > 1 Then
                                                        ' A missing CATEGORY throws here; the category is
                                                        ' skipped and Max keeps its value.
                                                        CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            ' Nothing compares equal to "" here, so a missing
                                                            ' list entry only matches a CATEGORY with empty
                                                            ' text.
                                                            If CostCategory = Bef_THROUGH_BILLS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    ' A missing NAME or AMOUNT stops this category
                                                                    ' before a row is appended for that centre.
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        ' Appended without any voucher fields, so only the
                                                                        ' category columns of this row are filled.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    Dim R_Count As Integer = 0
                                                                    ' Example: with Max at 3 and the ledger row at L,
                                                                    ' the centres go to L, L+1 and L+2. Each centre
                                                                    ' after the first appends a row before writing.
                                                                    R_Count = Max_RowCount_Actual

                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(8).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(9).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(10).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(11).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_PAYMENTS Then
                                                                ' Second group, columns 12 to 15, with R_Count fixed
                                                                ' at the span as for the first group.
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim R_Count As Integer = 0
                                                                    R_Count = Max_RowCount_Actual
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(12).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(13).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(14).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(14).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(15).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(15).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_DEBITNOTES Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim R_Count As Integer = 0
                                                                    R_Count = Max_RowCount_Actual
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(16).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(17).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(18).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(18).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(19).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(19).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_JOURNALS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim R_Count As Integer = 0
                                                                    R_Count = Max_RowCount_Actual
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(20).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(21).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(22).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(22).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(23).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(23).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Else
                                                        ' With Max at 1 or less, writes follow the current
                                                        ' last row, which is this ledger's own row.
                                                        CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                        ' Writing follows the current last row here. With
                                                        ' Max at 0 or 1 the ledger row is the last row, so
                                                        ' the first centre lands on it.
                                                        Try
                                                            If CostCategory = Bef_THROUGH_BILLS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                ' Every centre after the first appends one row, so a
                                                                ' category with n centres leaves this ledger
                                                                ' spanning n rows.
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_PAYMENTS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_DEBITNOTES Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            ElseIf CostCategory = Bef_THROUGH_JOURNALS Then
                                                                Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row3 As XmlNode In rows3
                                                                    CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                    CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                    If RowCount_Actual = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = CostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CostCentre
                                                                    If CostAmount.Contains("-") Then
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = CostAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If CostAmount.Contains("=") Then
                                                                            Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = CostAmount
                                                                        End If
                                                                    End If
                                                                    RowCount_Actual = RowCount_Actual + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                                ' Example: a first category with 2 centres gives 2;
                                                ' a second with 4 gives 2 + 4 - 1 = 5. A category
                                                ' with no matched centre leaves the value as it was.
                                                If Max_RowCount_Actual = 0 Then
                                                    ' With Max 0 the count is taken as it is; otherwise
                                                    ' one is subtracted for the first centre's reused
                                                    ' row.
                                                    Max_RowCount_Actual = RowCount_Actual
                                                ElseIf RowCount_Actual > 0 Then
                                                    Max_RowCount_Actual = Max_RowCount_Actual + RowCount_Actual - 1
                                                End If
                                                PrintCount = PrintCount + 4
                                            Next
                                        End If
                                    ElseIf DB_DisplayResults = "Column-Wise" Then
                                        ' Every category goes to columns 8-11, with one row per
                                        ' cost centre.
                                        Dim rows2 As XmlNodeList = row1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        ' This count of category allocations only chooses the
                                        ' flag.
                                        Dim RowCount As Integer = 0
                                        RowCount = rows2.Count

                                        ' One flag per ledger, "1" for no categories and "0"
                                        ' otherwise. The next voucher blanks this voucher's last
                                        ' rows unless some flag is "0".
                                        If Rb_Monthly_CCVouchers.Checked Then
                                            If RowCount = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        ' Not reset per category, so only the first centre of this
                                        ' ledger uses the row just added.
                                        Dim RowCount_Actual As Integer = 0
                                        ' Categories are taken in document order and written one
                                        ' after another down columns 8 to 11.
                                        For Each row2 As XmlNode In rows2
                                            CostCategory = ""
                                            CostCentre = ""
                                            CostAmount = ""
                                            ' A missing CATEGORY, NAME or AMOUNT ends the
                                            ' ALLLEDGERENTRIES loop for this voucher through the
                                            ' outer Catch.
                                            CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                            ' A category with no centres writes nothing, while its
                                            ' ledger's flag above was still "0".
                                            Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                            For Each row3 As XmlNode In rows3
                                                CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                CostAmount = row3.SelectSingleNode("AMOUNT").InnerText

                                                If RowCount_Actual = 0 Then
                                                Else
                                                    ' Appended rows carry no voucher fields; only
                                                    ' columns 8 to 11 are filled.
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If


                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCategory
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre
                                                If CostAmount.Contains("-") Then
                                                    If CostAmount.Contains("=") Then
                                                        Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If CostAmount.Contains("=") Then
                                                        Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostAmount
                                                    End If
                                                End If
                                                RowCount_Actual = RowCount_Actual + 1
                                            Next
                                            ' These fields end up holding the type and number of
                                            ' the last voucher whose ledger had a category.
                                            Previous_VoucherType = voucherType
                                            Previous_VoucherNumber = vchNo


                                        Next
                                    End If
                                End If
                            End If

                            ' Counted for every ALLLEDGERENTRIES entry, whatever path it took.
                            LedCounter = LedCounter + 1
                        Next
                    Catch ex As Exception
                    End Try

                    ' This Try is separate from the ALLLEDGERENTRIES one, so inventory allocations
                    ' are listed even when that loop ended early.
                    Try
                        ' Inventory accounting allocations add only ledger name and amount; their
                        ' cost categories are never read. The two-step path collects the
                        ' allocations of every inventory entry in document order.
                        Dim rows1 As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        ' The allocations of all inventory entries are taken together in document
                        ' order.
                        For Each row1 As XmlNode In rows1
                            ' Reuses the header row only when the voucher had no ledger entry of
                            ' any kind before this one.
                            If LedCounter = 0 Then
                                LedName = ""
                                LedAmount = ""
                                Try
                                    LedName = row1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAmount = row1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                ' Only name and amount are written here; the header row already
                                ' holds date, type, number, party and narration.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                If LedAmount.Contains("-") Then
                                    If LedAmount.Contains("=") Then
                                        Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                    Else
                                        ' Example: "-80.50" shows "80.50" in column 4.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedAmount.Contains("=") Then
                                        Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                    End If
                                End If
                            Else
                                ' From the second entry overall, each allocation gets the column
                                ' check and a new row.
                                Try
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try

                                ' Each further allocation gets its own row with date, type, number
                                ' and party but no narration.
                                M_DGV_DisplayExt.Rows.Add()
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ProperDate
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = voucherType
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchNo
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName
                                LedName = ""
                                LedAmount = ""
                                Try
                                    LedName = row1.SelectSingleNode("LEDGERNAME").InnerText
                                    LedAmount = row1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                If LedAmount.Contains("-") Then
                                    If LedAmount.Contains("=") Then
                                        Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                    End If
                                Else
                                    If LedAmount.Contains("=") Then
                                        Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                    End If
                                End If
                            End If
                            ' LedCounter keeps counting across all three entry lists of the
                            ' voucher.
                            LedCounter = LedCounter + 1
                        Next
                    Catch ex As Exception
                    End Try
                Next
                ' The last voucher has no following voucher to run the check above, so
                ' it is checked here.
                If Ary_TransWithoutCC_Month.Count > 0 AndAlso Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' Example: Prev_FirstRow 20 and RowCount 23 clear rows 20, 21 and 22 in
                    ' columns 0 to 29.
                    For r = Prev_FirstRow To M_DGV_DisplayExt.RowCount - 1
                        ' Column 30 is not cleared, the same range the per-voucher blanking uses.
                        For c = 0 To 29
                            M_DGV_DisplayExt.Rows(r).Cells(c).Value = ""
                        Next
                    Next
                End If
            Catch ex As Exception
            End Try
        ElseIf M_Rb_Ext_Select.Checked = True Then
            ' The cleaned text is stored back into responseFromTallyServer, so the field stays
            ' changed after this branch too.
            Try
                ' Removes character 5 for the same reason as in the all-vouchers path: XML 1.0
                ' does not allow it, and the direct Load would fail.
                responseFromTallyServer = responseFromTallyServer.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try

            ' As in the other branch, one Try covers parsing, all vouchers and the final check,
            ' and rows already added stay if it ends early.
            Try
                Dim doc As XmlDocument = New XmlDocument()
                ' Only a failure of this first Load leads to the file fallback.
                Try
                    doc.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' If the direct parse fails, the document is read from the fixed file under
                    ' pfFolderPath. A failure there ends the method through the outer Catch.
                    GetNewXMLFile(responseFromTallyServer)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' Reused by the For Each below rather than declared there.
                Dim node As XmlNode
                ' Evaluated from the document root. A different nesting gives an empty list and no
                ' rows.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' Starting at the grid's row count means leftover flags from an earlier call blank
                ' zero rows at the first voucher.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Vouchers are visited in document order; whether one adds rows depends on the
                ' checked items.
                For Each node In nodes
                    Try
                        ' Flags come from the previous voucher node whether or not it matched a
                        ' selected type. A voucher that matched nothing added no flags, so nothing
                        ' is blanked after it.
                        If Ary_TransWithoutCC_Month.Contains("0") Then
                        Else
                            ' Blanks the previous voucher's rows in place.
                            Dim TransWithoutCC_Count As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                            ' Example: a previous voucher matched by two checked items added rows
                            ' for both matches, and all of them are counted from Prev_FirstRow and
                            ' cleared.
                            For k = 1 To TransWithoutCC_Count
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(0).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(6).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(7).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(8).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(9).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(10).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(11).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(12).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(13).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(14).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(15).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(16).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(17).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(18).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(19).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(20).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(21).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(22).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(23).Value = ""
                                ' Columns 24 to 29 are cleared although nothing above column 23 is
                                ' written; column 30 stays as it is.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(28).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - k).Cells(29).Value = ""
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    Dim tdate As String = ""
                    Dim voucherType As String = ""
                    Dim vchNo As String = ""
                    Dim partyName As String = ""
                    Dim NarrationValue As String = Nothing
                    ' ProperDate stays Nothing without a DATE of at least eight characters.
                    Dim ProperDate As String = Nothing
                    Dim ProperCC_Month As String = Nothing
                    Dim CostCategory As String = Nothing
                    Dim CostCentre As String = Nothing
                    Dim CostAmount As String = Nothing
                    Dim defaultCurrency As String = Nothing
                    ' Starts as "NO", which never equals "yes" ignoring case, so without an
                    ' ISOPTIONAL read there is no prefix.
                    Dim currencyValue As String = "NO"

                    ' Cleared for every voucher node, including ones that no checked item matches
                    ' and Attendance vouchers.
                    Ary_TransWithoutCC_Month.Clear()

                    ' A missing element stops the remaining reads of this Try, in the order DATE,
                    ' VOUCHERTYPENAME, VOUCHERNUMBER, ISOPTIONAL.
                    Try
                        ' A missing DATE or VOUCHERTYPENAME leaves voucherType "", which can match
                        ' only a checked item whose text is empty.
                        tdate = node.SelectSingleNode("DATE").InnerText
                        ' In this branch voucherType also decides whether the voucher is listed at
                        ' all, through the checked-item test below.
                        voucherType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        ' Continue For here moves to the next voucher node, since the checked-item
                        ' loop has not started yet.
                        Try
                            ' Attendance vouchers are skipped even when that type is checked.
                            If voucherType = "Attendance" Then
                                Continue For
                            End If
                        Catch ex As Exception
                        End Try

                        ' The number is read before ISOPTIONAL, so it survives a missing
                        ' ISOPTIONAL.
                        vchNo = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                        currencyValue = node.SelectSingleNode("ISOPTIONAL").InnerText
                        ' Case is ignored; the prefix is joined with no space, as in
                        ' "(Optional)12".
                        If LCase(currencyValue) = LCase("Yes") Then
                            ' Applied before the checked-item loop, so every copy of the voucher
                            ' carries the prefix.
                            vchNo = "(Optional)" & vchNo
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        ' A missing PARTYNAME leaves "" in column 6.
                        partyName = node.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    ' Narration has its own Try, independent of the party read.
                    Try
                        ' InnerText flattens any child markup under NARRATION into one string.
                        NarrationValue = node.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    ' Both paths build the same display text; the Catch only repeats the
                    ' expression after an exception.
                    Try
                        If Not tdate Is Nothing AndAlso tdate.Length >= 8 Then
                            ' This result is overwritten on the next line. CDate, parsing by the
                            ' current culture, only decides whether the Catch runs.
                            ProperDate = CStr(CDate(tdate.Substring(6, 2) & "/" & tdate.Substring(4, 2) & "/" & tdate.Substring(0, 4)))
                            ' Characters 0-3 are the year, 4-5 the month and 6-7 the day, shown as
                            ' day, getMonthName text and year.
                            ProperDate = tdate.Substring(6, 2) & " " & getMonthName(tdate.Substring(4, 2)) & " " & tdate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' Same text as the Try path. A DATE shorter than eight characters, or a
                        ' missing DATE, never reaches here.
                        ProperDate = tdate.Substring(6, 2) & " " & getMonthName(tdate.Substring(4, 2)) & " " & tdate.Substring(0, 4)
                    End Try

                    ' Each checked item in M_Chk_Ext_VchType is tried in turn, and a voucher is
                    ' written once for every checked item that matches it. Two checked items that
                    ' differ only in case would write the same voucher twice.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' With no checked items the upper bound is -1 and the body never runs, so the
                    ' voucher adds no rows.
                    For selectedvoucher As Integer = 0 To M_Chk_Ext_VchType.CheckedItems.Count - 1
                        ' Both conditions must hold: the item text must be in SelectedVoucher1,
                        ' and the voucher type must equal it ignoring case. VB's And evaluates
                        ' both sides.
                        If SelectedVoucher1.Contains(M_Chk_Ext_VchType.CheckedItems.Item(selectedvoucher).ToString) And LCase(voucherType) = LCase(M_Chk_Ext_VchType.CheckedItems.Item(selectedvoucher).ToString) Then
                            ' The column check runs only for matching vouchers, right before their
                            ' header row.
                            Try
                                M_DGV_DisplayExt.Refresh()
                                ' Ensures columns 0 to 30 exist before any Cells(n) below. On a
                                ' data-bound grid the setter throws and is ignored.
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try
                            ' Header row for this voucher. RowCount - 1 is this row only while the
                            ' grid shows no new-row placeholder.
                            M_DGV_DisplayExt.Rows.Add()
                            ' RowCount - 1 is evaluated for each cell; no row is added between
                            ' these writes, so all five hit the header row.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ProperDate
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = voucherType
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchNo
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName
                            ' Only the header row carries narration in this branch too.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = NarrationValue


                            ' Read again for each matching checked item, so a voucher matched
                            ' twice lists its ledgers twice.
                            Dim rows As XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                            ' Local to this match, so each matching checked item starts again with
                            ' a fresh header row.
                            Dim LedCounter As Integer = 0
                            ' Document order. With no entries, ALLLEDGERENTRIES is next and
                            ' LedCounter is still 0.
                            For Each row As XmlNode In rows
                                If LedCounter = 0 Then
                                    ' Declared per entry and starting empty, so a missing node
                                    ' gives an empty cell and an empty amount goes to column 5.
                                    Dim LedName As String = ""
                                    Dim LedAmount As String = ""
                                    Try
                                        LedName = row.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmount = row.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' Written even when the reads failed, giving an empty ledger
                                    ' name.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                    ' Text containing "-" goes to column 4, everything else to
                                    ' column 5. With "=", only the part after the first "=" is
                                    ' kept.
                                    If LedAmount.Contains("-") Then
                                        If LedAmount.Contains("=") Then
                                            Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                            ' Example: "x=-500.00" keeps its minus here, because
                                            ' the removed sequence is minus, ₹, space; column 4
                                            ' shows "-500.00".
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                        Else
                                            ' Example: "-1,250.00" becomes "1,250.00".
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedAmount.Contains("=") Then
                                            Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                        Else
                                            ' Example: "750.00" has no minus and no "=", so it
                                            ' goes to column 5 unchanged.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                        End If
                                    End If
                                Else
                                    ' From the second entry on, the column check runs before each
                                    ' new row.
                                    Try
                                        M_DGV_DisplayExt.Refresh()
                                        M_DGV_DisplayExt.ColumnCount = 31
                                    Catch ex As Exception

                                    End Try
                                    ' Each further ledger entry gets its own row, repeating every
                                    ' voucher field except narration.
                                    M_DGV_DisplayExt.Rows.Add()
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ProperDate
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = voucherType
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchNo
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName

                                    Dim LedName As String = ""
                                    Dim LedAmount As String = ""
                                    Try
                                        LedName = row.SelectSingleNode("LEDGERNAME").InnerText
                                        LedAmount = row.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                    If LedAmount.Contains("-") Then
                                        If LedAmount.Contains("=") Then
                                            Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                        End If
                                    Else
                                        If LedAmount.Contains("=") Then
                                            Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                        End If
                                    End If
                                End If

                                ' Shared with the ALLLEDGERENTRIES and inventory loops below, so
                                ' only one entry in total fills the header row.
                                LedCounter = LedCounter + 1
                            Next

                            ' A separate Try. An exception escaping an entry here ends the
                            ' remaining ALLLEDGERENTRIES entries of this match, but the inventory
                            ' loop still runs.
                            Try
                                Dim rows1 As XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                                ' Only these entries carry cost categories into the grid.
                                For Each row1 As XmlNode In rows1
                                    ' The first entry of the voucher writes into the header row.
                                    If LedCounter = 0 Then
                                        ' Fresh locals, so nothing from LEDGERENTRIES carries into
                                        ' this entry.
                                        Dim LedName As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            LedName = row1.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = row1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If
                                        ' Starts as Nothing; the read below sets it only when the
                                        ' bank allocation path exists.
                                        Dim Leder_Type As String = Nothing
                                        Try
                                            ' Only the first BANKALLOCATIONS.LIST child's
                                            ' TRANSACTIONTYPE is taken.
                                            Leder_Type = row1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception
                                        End Try

                                        ' Unchecked, the category allocations of the entry are
                                        ' ignored.
                                        If M_Chk_CostCentre1.Checked = True Then
                                            If DB_DisplayResults = "Row-Wise" Then
                                                ' Only CATEGORYALLOCATIONS.LIST elements directly
                                                ' under this entry are read.
                                                Dim rows2 As XmlNodeList = row1.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                                Dim RowCount As Integer = 0
                                                ' A local count of category allocations, separate
                                                ' from the grid's own RowCount.
                                                RowCount = rows2.Count
                                                ' No categories: the header row is blanked in place,
                                                ' clearing the voucher's date, type, number, party
                                                ' and narration along with the ledger.
                                                If RowCount = 0 Then
                                                    ' The row stays in the grid, so entries added after
                                                    ' it go below an empty line.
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
                                                    ' Row-Wise again places each recognised category in
                                                    ' its own four-column group, sharing rows with the
                                                    ' other groups.
                                                    Dim PrintCount As Integer = 0
                                                    Dim RowCount_Actual As Integer = 0
                                                    ' At 0, the first category writes through RowCount -
                                                    ' 1 onto the header row.
                                                    Dim Max_RowCount_Actual As Integer = 0
                                                    ' The first category in document order that writes a
                                                    ' centre sets the span the others align to.
                                                    For Each row2 As XmlNode In rows2
                                                        ' Reset per category, so a failed CATEGORY read
                                                        ' leaves "" instead of the last name.
                                                        CostCategory = ""
                                                        CostCentre = ""
                                                        CostAmount = ""

                                                        ' Reset per category so its first centre reuses an
                                                        ' existing row.
                                                        RowCount_Actual = 0
                                                        Dim Bef_THROUGH_BILLS As String = Nothing
                                                        Dim Bef_THROUGH_PAYMENTS As String = Nothing
                                                        Dim Bef_THROUGH_DEBITNOTES As String = Nothing
                                                        Dim Bef_THROUGH_JOURNALS As String = Nothing

                                                        ' A list shorter than four entries leaves the
                                                        ' remaining names Nothing, and their column groups
                                                        ' stay empty.
                                                        Try
                                                            Bef_THROUGH_BILLS = Ary_ListOfCC.Item(0)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Bef_THROUGH_PAYMENTS = Ary_ListOfCC.Item(1)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Bef_THROUGH_DEBITNOTES = Ary_ListOfCC.Item(2)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Bef_THROUGH_JOURNALS = Ary_ListOfCC.Item(3)
                                                        Catch ex As Exception
                                                        End Try
                                                        ' A failure here still lets the span update below
                                                        ' run with the centres counted so far.
                                                        Try
                                                            ' From two rows on, each category's first centre goes
                                                            ' back to the ledger row RowCount -
                                                            ' Max_RowCount_Actual.
                                                            If Max_RowCount_Actual > 1 Then
                                                                ' A missing CATEGORY throws and skips this category.
                                                                CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                                ' Absorbs failures inside the centre loops; centres
                                                                ' already written stay.
                                                                Try
                                                                    ' Nothing equals "" under VB's =, so a missing entry
                                                                    ' only matches a CATEGORY with empty text.
                                                                    If CostCategory = Bef_THROUGH_BILLS Then
                                                                        ' Centres are read only from
                                                                        ' COSTCENTREALLOCATIONS.LIST directly under this
                                                                        ' category.
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            ' Both reads happen before the append, so a missing
                                                                            ' one adds no empty row.
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                ' This appended row gets only the category cells, no
                                                                                ' voucher fields.
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim R_Count As Integer = 0
                                                                            ' Example: Max 3 and ledger row L put the centres at
                                                                            ' L, L+1 and L+2. Each centre after the first
                                                                            ' appends one row.
                                                                            R_Count = Max_RowCount_Actual

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(8).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(9).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(10).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(11).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_PAYMENTS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim R_Count As Integer = 0
                                                                            ' Fixed at the span, so this group also starts on
                                                                            ' the header row.
                                                                            R_Count = Max_RowCount_Actual
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(12).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(13).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(14).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(14).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(15).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(15).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_DEBITNOTES Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim R_Count As Integer = 0
                                                                            R_Count = Max_RowCount_Actual
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(16).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(17).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(18).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(18).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(19).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(19).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_JOURNALS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim R_Count As Integer = 0
                                                                            R_Count = Max_RowCount_Actual
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(20).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(21).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(22).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(22).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(23).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(23).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                            Else
                                                                ' At 1 or less, writing starts at the current last
                                                                ' row, which is the ledger row.
                                                                CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                                ' Same match, with rows addressed from the current
                                                                ' last row.
                                                                Try
                                                                    If CostCategory = Bef_THROUGH_BILLS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        ' The first centre goes to the header row, and each
                                                                        ' later one to a row appended just before it.
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_PAYMENTS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        ' Example: Max 0 and a first category that matches
                                                                        ' only the second name fill columns 12 to 15 from
                                                                        ' the header row; columns 8 to 11 stay empty there.
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_DEBITNOTES Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_JOURNALS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                            End If
                                                        Catch ex As Exception
                                                        End Try

                                                        ' The first category sets the count; each later one
                                                        ' adds its centres minus one. Example: 3 then 2
                                                        ' gives 3 + 2 - 1 = 4.
                                                        If Max_RowCount_Actual = 0 Then
                                                            ' Example: a first category with no matching name
                                                            ' gives 0 and leaves the span at 0, so the next
                                                            ' category still starts on the header row.
                                                            Max_RowCount_Actual = RowCount_Actual
                                                        ElseIf RowCount_Actual > 0 Then
                                                            Max_RowCount_Actual = Max_RowCount_Actual + RowCount_Actual - 1
                                                        End If
                                                        PrintCount = PrintCount + 4
                                                    Next
                                                End If
                                            ElseIf DB_DisplayResults = "Column-Wise" Then
                                                ' Column-Wise ignores Ary_ListOfCC and writes every
                                                ' category to columns 8-11.
                                                Dim rows2 As XmlNodeList = row1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                ' Used only to pick the flag; the loop reads rows2
                                                ' itself.
                                                Dim RowCount As Integer = 0
                                                RowCount = rows2.Count
                                                ' Adds one flag per ledger, used at the start of the
                                                ' next voucher node to decide whether this voucher's
                                                ' last rows are blanked.
                                                If Rb_Monthly_CCVouchers.Checked Then
                                                    ' A ledger with categories but no cost centres still
                                                    ' adds "0".
                                                    If RowCount = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If
                                                ' Never reset per category, so only the first centre
                                                ' of the ledger shares its row.
                                                Dim RowCount_Actual As Integer = 0
                                                ' All categories of the ledger go down columns 8 to
                                                ' 11, one after another.
                                                For Each row2 As XmlNode In rows2
                                                    CostCategory = ""
                                                    CostCentre = ""
                                                    CostAmount = ""
                                                    ' A missing node here ends the ALLLEDGERENTRIES loop
                                                    ' for this voucher; the inventory allocations are
                                                    ' still read.
                                                    CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                    ' A category without centres writes nothing and
                                                    ' appends no row.
                                                    Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                    For Each row3 As XmlNode In rows3
                                                        CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                        CostAmount = row3.SelectSingleNode("AMOUNT").InnerText

                                                        If RowCount_Actual = 0 Then
                                                        Else
                                                            ' Appended rows carry only the category cells.
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCategory
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre
                                                        If CostAmount.Contains("-") Then
                                                            If CostAmount.Contains("=") Then
                                                                Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostAmount.Replace("-", "")
                                                            End If
                                                        Else
                                                            If CostAmount.Contains("=") Then
                                                                Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostAmount
                                                            End If
                                                        End If
                                                        RowCount_Actual = RowCount_Actual + 1
                                                    Next
                                                    ' These fields hold the type and number of this
                                                    ' voucher after any ledger with a category.
                                                    Previous_VoucherType = voucherType
                                                    Previous_VoucherNumber = vchNo


                                                Next
                                            End If
                                        End If
                                    Else
                                        ' From the second entry on, the ledger gets its own row
                                        ' with the voucher fields except narration.
                                        Try
                                            ' Runs when the voucher already has a row from an
                                            ' earlier entry of this match.
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31
                                        Catch ex As Exception

                                        End Try

                                        ' This new row is the entry's ledger row and the anchor
                                        ' for its cost centres.
                                        M_DGV_DisplayExt.Rows.Add()
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ProperDate
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = voucherType
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchNo
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName
                                        Dim LedName As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            LedName = row1.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = row1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If

                                        Dim Leder_Type As String = Nothing
                                        Try
                                            Leder_Type = row1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception
                                        End Try

                                        ' Same three-way choice as for the first entry of this
                                        ' match.
                                        If M_Chk_CostCentre1.Checked = True Then
                                            If DB_DisplayResults = "Row-Wise" Then
                                                ' Only categories directly under this entry are
                                                ' read.
                                                Dim rows2 As XmlNodeList = row1.SelectNodes("CATEGORYALLOCATIONS.LIST")

                                                Dim RowCount As Integer = 0
                                                RowCount = rows2.Count
                                                ' No categories: only this ledger's own row is
                                                ' blanked, and the header row stays.
                                                If RowCount = 0 Then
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
                                                    ' Same Row-Wise layout, starting on the row just
                                                    ' added for this ledger.
                                                    Dim PrintCount As Integer = 0
                                                    Dim RowCount_Actual As Integer = 0
                                                    ' The span starts at 0 for each ledger, so
                                                    ' categories of one ledger never align with rows of
                                                    ' another.
                                                    Dim Max_RowCount_Actual As Integer = 0
                                                    ' Categories in document order; the first one that
                                                    ' writes a centre sets the span.
                                                    For Each row2 As XmlNode In rows2
                                                        CostCategory = ""
                                                        CostCentre = ""
                                                        CostAmount = ""

                                                        RowCount_Actual = 0
                                                        Dim Bef_THROUGH_BILLS As String = Nothing
                                                        Dim Bef_THROUGH_PAYMENTS As String = Nothing
                                                        Dim Bef_THROUGH_DEBITNOTES As String = Nothing
                                                        Dim Bef_THROUGH_JOURNALS As String = Nothing

                                                        ' Names are reread for every category. A missing
                                                        ' entry stays Nothing and its column group is never
                                                        ' filled.
                                                        Try
                                                            Bef_THROUGH_BILLS = Ary_ListOfCC.Item(0)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Bef_THROUGH_PAYMENTS = Ary_ListOfCC.Item(1)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Bef_THROUGH_DEBITNOTES = Ary_ListOfCC.Item(2)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Bef_THROUGH_JOURNALS = Ary_ListOfCC.Item(3)
                                                        Catch ex As Exception
                                                        End Try
                                                        ' Failures here still reach the span update below.
                                                        Try
                                                            ' From two rows on, positions are counted back from
                                                            ' the end through R_Count.
                                                            If Max_RowCount_Actual > 1 Then
                                                                ' A missing CATEGORY skips the category and keeps
                                                                ' the span.
                                                                CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    ' Only the first Ary_ListOfCC entry holding this
                                                                    ' name is used when names repeat.
                                                                    If CostCategory = Bef_THROUGH_BILLS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            ' Read before the append, so a missing NAME or
                                                                            ' AMOUNT adds no empty row.
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                ' Only the category cells of this appended row are
                                                                                ' filled.
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim R_Count As Integer = 0
                                                                            ' Example: Max 5 puts the first centre five rows up
                                                                            ' from the end, on the ledger row, and each further
                                                                            ' centre one row lower.
                                                                            R_Count = Max_RowCount_Actual

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(8).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(9).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(10).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(11).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_PAYMENTS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim R_Count As Integer = 0
                                                                            ' Same fixed R_Count, so this group starts on the
                                                                            ' ledger row.
                                                                            R_Count = Max_RowCount_Actual
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(12).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(13).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(14).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(14).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(15).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(15).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_DEBITNOTES Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim R_Count As Integer = 0
                                                                            R_Count = Max_RowCount_Actual
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(16).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(17).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(18).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(18).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(19).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(19).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_JOURNALS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim R_Count As Integer = 0
                                                                            R_Count = Max_RowCount_Actual
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(20).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(21).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(22).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(22).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(23).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - R_Count).Cells(23).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                            Else
                                                                ' At 1 or less, writes follow the current last row.
                                                                CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                                ' Same four-way match, addressed from the current
                                                                ' last row.
                                                                Try
                                                                    If CostCategory = Bef_THROUGH_BILLS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        ' First centre on the ledger row, each later one on
                                                                        ' a row appended just before it.
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_PAYMENTS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_DEBITNOTES Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    ElseIf CostCategory = Bef_THROUGH_JOURNALS Then
                                                                        Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row3 As XmlNode In rows3
                                                                            CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                                            CostAmount = row3.SelectSingleNode("AMOUNT").InnerText
                                                                            If RowCount_Actual = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = CostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CostCentre
                                                                            If CostAmount.Contains("-") Then
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = CostAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If CostAmount.Contains("=") Then
                                                                                    Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = CostAmount
                                                                                End If
                                                                            End If
                                                                            RowCount_Actual = RowCount_Actual + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                            End If
                                                        Catch ex As Exception
                                                        End Try

                                                        ' Example: counts 2, 2 and 1 give 2, then 3, then 3.
                                                        If Max_RowCount_Actual = 0 Then
                                                            ' The first category to write a centre sets the
                                                            ' span; one that writes none leaves it 0.
                                                            Max_RowCount_Actual = RowCount_Actual
                                                        ElseIf RowCount_Actual > 0 Then
                                                            Max_RowCount_Actual = Max_RowCount_Actual + RowCount_Actual - 1
                                                        End If
                                                        PrintCount = PrintCount + 4
                                                    Next
                                                End If
                                            ElseIf DB_DisplayResults = "Column-Wise" Then
                                                ' Every category goes to columns 8-11, one row per
                                                ' centre.
                                                Dim rows2 As XmlNodeList = row1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                ' Used only to choose the flag.
                                                Dim RowCount As Integer = 0
                                                RowCount = rows2.Count

                                                ' Flags "1" for no categories and "0" otherwise,
                                                ' read back at the start of the next voucher node.
                                                If Rb_Monthly_CCVouchers.Checked Then
                                                    ' An entry with categories but no centres still adds
                                                    ' "0".
                                                    If RowCount = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If
                                                ' Only the very first centre of the ledger reuses
                                                ' its row.
                                                Dim RowCount_Actual As Integer = 0
                                                ' Categories in document order, all in columns 8 to
                                                ' 11.
                                                For Each row2 As XmlNode In rows2
                                                    CostCategory = ""
                                                    CostCentre = ""
                                                    CostAmount = ""
                                                    ' A missing CATEGORY, NAME or AMOUNT ends this
                                                    ' voucher's ALLLEDGERENTRIES loop through the Catch
                                                    ' below.
                                                    CostCategory = row2.SelectSingleNode("CATEGORY").InnerText
                                                    ' A category with no centres writes nothing.
                                                    Dim rows3 As XmlNodeList = row2.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                    For Each row3 As XmlNode In rows3
                                                        CostCentre = row3.SelectSingleNode("NAME").InnerText
                                                        CostAmount = row3.SelectSingleNode("AMOUNT").InnerText

                                                        If RowCount_Actual = 0 Then
                                                        Else
                                                            ' Only columns 8 to 11 of the appended row are
                                                            ' filled.
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If


                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = CostCategory
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre
                                                        If CostAmount.Contains("-") Then
                                                            If CostAmount.Contains("=") Then
                                                                Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount_Ary(1).Replace("-₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostAmount.Replace("-", "")
                                                            End If
                                                        Else
                                                            If CostAmount.Contains("=") Then
                                                                Dim Amount_Ary As String() = CostAmount.Split(New Char() {"="c})
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostAmount
                                                            End If
                                                        End If
                                                        RowCount_Actual = RowCount_Actual + 1
                                                    Next
                                                    ' After any ledger with a category, these hold this
                                                    ' voucher's type and number.
                                                    Previous_VoucherType = voucherType
                                                    Previous_VoucherNumber = vchNo

                                                Next
                                            End If
                                        End If
                                    End If

                                    ' Counts every ALLLEDGERENTRIES entry so that later entries,
                                    ' including inventory allocations, add rows.
                                    LedCounter = LedCounter + 1
                                Next
                            Catch ex As Exception
                            End Try

                            ' A separate Try, so inventory allocations are listed even if
                            ' ALLLEDGERENTRIES ended early.
                            Try
                                ' Inventory accounting allocations show only ledger and amount;
                                ' their cost categories are not read.
                                Dim rows1 As XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                ' Allocations of all inventory entries, in document order.
                                For Each row1 As XmlNode In rows1
                                    ' Fills the header row only when no ledger entry came before.
                                    If LedCounter = 0 Then
                                        Dim LedName As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            LedName = row1.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = row1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        ' Only name and amount; the header row already holds the
                                        ' voucher fields.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                            Else
                                                ' Text with neither a minus nor "=" is shown
                                                ' unchanged in column 5.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If
                                    Else
                                        ' Each later allocation gets the column check and a new
                                        ' row.
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31
                                        Catch ex As Exception

                                        End Try
                                        ' Each further allocation gets its own row, with narration
                                        ' left empty.
                                        M_DGV_DisplayExt.Rows.Add()
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ProperDate
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = voucherType
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vchNo
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = partyName
                                        Dim LedName As String = ""
                                        Dim LedAmount As String = ""
                                        Try
                                            LedName = row1.SelectSingleNode("LEDGERNAME").InnerText
                                            LedAmount = row1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName
                                        If LedAmount.Contains("-") Then
                                            If LedAmount.Contains("=") Then
                                                Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount_Ary(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = LedAmount.Replace("-", "")
                                            End If
                                        Else
                                            If LedAmount.Contains("=") Then
                                                Dim Amount_Ary As String() = LedAmount.Split(New Char() {"="c})
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount_Ary(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = LedAmount
                                            End If
                                        End If
                                    End If
                                    ' Counted after writing, so the first entry of the voucher
                                    ' sees 0.
                                    LedCounter = LedCounter + 1
                                Next
                            Catch ex As Exception
                            End Try

                        End If
                    Next
                Next
                ' The last voucher has no following voucher to run the check above, so
                ' it is checked here.
                If Ary_TransWithoutCC_Month.Count > 0 AndAlso Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' Example: Prev_FirstRow 5 and RowCount 9 clear rows 5 to 8 in columns 0 to
                    ' 29. Prev_FirstRow is the value set for the last voucher node, even one that
                    ' matched no checked item; in that case the list is empty and nothing runs.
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
#End Region
End Class
