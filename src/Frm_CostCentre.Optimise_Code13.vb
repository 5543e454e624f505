' Fills the grid M_DGV_DisplayExt from the voucher XML in responseFromTallyServer, either for
' every voucher type or only for the types ticked in M_Chk_Ext_VchType. Each branch cleans and
' parses the text, falling back to a file after GetNewXMLFile. It then walks the VOUCHER nodes in
' order, adding a header row and rows for LEDGERENTRIES, ALLLEDGERENTRIES and inventory accounting
' allocations at the bottom of the grid. Cost-centre columns come only from ALLLEDGERENTRIES, laid
' out by DB_DisplayResults and, in row-wise mode, by the first four names in Ary_ListOfCC. Flags
' left in Ary_TransWithoutCC_Month by one voucher decide, when the next voucher starts or the loop
' ends, whether that voucher's rows are emptied.
Imports System.IO
Imports System.Xml

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends rows to M_DGV_DisplayExt from the voucher XML in responseFromTallyServer. Every
    ''' voucher gets one row for its first ledger line and one more row for each later ledger line.
    ''' Extra rows are added for cost-centre allocations when M_Chk_CostCentre1 is ticked. The grid
    ''' is never cleared here, so rows already present stay above the new ones. Any exception that
    ''' reaches the outer Catch ends the whole run silently, and rows already written stay in the
    ''' grid.
    ''' </summary>
    Private Sub Optimise_Code13()

        ' Branch for every voucher type. The two radio buttons are tested in this order, so if
        ' both were checked only this branch would run. If neither is checked, the method ends
        ' without touching the grid, the response field or Ary_TransWithoutCC_Month.
        If (M_Rb_Ext_All.Checked) Then


            ' Replace swaps every occurrence for one space, not only the first, so the text keeps
            ' its length. The cleaned text is stored back in the field, so if in-memory parsing
            ' fails below, GetNewXMLFile also receives the cleaned version rather than the
            ' original.
            Try
                ' Character code 5 is not allowed in an XML 1.0 document, and Load would reject
                ' the whole response because of it. If the response is Nothing the Replace throws
                ' and is skipped, and the Load below then fails as well.
                responseFromTallyServer = responseFromTallyServer.Replace(Convert.ToChar(5), " ")
            Catch ex As Exception

            End Try


            ' Everything from parsing to the final flag cleanup sits in this Try. Errors that no
            ' inner Try catches land in its Catch, such as a failed fallback load or a failure
            ' while writing a header row. That Catch ends the branch quietly: rows written so far
            ' stay, and the final blank check and Clear are skipped.
            Try
                Dim xmlDoc As XmlDocument
                Dim xmlNodeList As XmlNodeList


                ' A new document is built for each call, so nodes from an earlier response never
                ' mix into this run.
                xmlDoc = New XmlDocument
                Try
                    ' Parses the response straight from memory. Any parse failure, including a
                    ' Nothing response, switches to the file path below.
                    xmlDoc.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' If the raw response does not parse, GetNewXMLFile is given the response and
                    ' the document is then loaded from test_Db.XML under pfFolderPath. If that
                    ' load throws too, the outer Catch ends the run with no rows added.
                    GetNewXMLFile(responseFromTallyServer)
                    ' This file is read only after GetNewXMLFile has run, so whatever that call
                    ' leaves at this path is what gets parsed. The path is formed by appending a
                    ' fixed subfolder and file name to pfFolderPath.
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' The path is absolute, so it is evaluated from the document root even though
                ' DocumentElement is the context node. If no VOUCHER nodes match, the list is
                ' empty and no rows are added.
                xmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' Starts at the grid's current row count, so on the first voucher RowCount -
                ' Prev_FirstRow is 0. The blank check therefore cannot empty rows that were in the
                ' grid before this run, even when stale flags with no "0" are still in the list.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount

                ' Each VOUCHER produces one header row plus rows for its ledger lines, in document
                ' order.
                For Each ledTag As XmlNode In xmlNodeList

                    ' The check runs before this voucher is read. Prev_FirstRow still marks the
                    ' first row of the last voucher that was written, so the check can only empty
                    ' rows that voucher added. A failure inside is swallowed, and the new voucher
                    ' is still read and written.
                    Try
                        ' Ary_TransWithoutCC_Month still holds the flags recorded by the previous
                        ' voucher in column-wise monthly mode: "1" for a ledger entry with no
                        ' category allocation, "0" for one with allocations. If any entry had
                        ' allocations, nothing is blanked. If the list is empty it holds no "0",
                        ' but Count is 0 and the loop below does nothing.
                        If Ary_TransWithoutCC_Month.Contains("0") Then

                        Else
                            'hide all blank rows for respective column-wise vouchers
                            Dim HideBlankRows As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                            ' Counts up from the bottom of the grid to the voucher's first row
                            ' (Prev_FirstRow), whichever loop added those rows. Rows are emptied,
                            ' not removed, so RowCount does not change and later RowCount - 1
                            ' writes still reach the newest row.
                            For i = 1 To HideBlankRows
                                ' Example: the previous voucher began at row 10 and the grid now
                                ' holds 13 rows, so HideBlankRows is 3 and passes i = 1, 2, 3
                                ' empty rows 12, 11 and 10. Each pass clears cells 0 to 29 of one
                                ' row.
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(0).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(6).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(7).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(8).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(9).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(10).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(11).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(12).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(13).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(14).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(15).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(16).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(17).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(18).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(19).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(20).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(21).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(22).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(23).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(28).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(29).Value = ""

                            Next
                        End If
                    Catch ex As Exception

                    End Try
                    ' These values are reset for each voucher, so a node missing from one voucher
                    ' never carries the previous voucher's value.
                    Dim Date_Ext_Select As String = ""
                    Dim VchType_Ext_Select As String = ""
                    Dim VchNumber_Ext_Select As String = ""
                    Dim PartyName_Ext_Select As String = ""
                    ' Narration, the formatted date and the three cost-centre strings start as
                    ' Nothing, not empty text. A voucher with no NARRATION, or with no DATE of at
                    ' least eight characters, therefore writes Nothing rather than empty text into
                    ' column 7 or column 0 of its header row.
                    Dim Naration_Ext_Select As String = Nothing
                    Dim Ext_Date As String = Nothing
                    Dim Ledger_CostCentreCategory As String = Nothing
                    Dim Ledger_CostCentreName As String = Nothing
                    Dim Ledger_CostCentreAmount As String = Nothing
                    ' The default "NO" never passes the "yes" test below. Any voucher whose
                    ' ISOPTIONAL cannot be read therefore keeps a plain voucher number, whatever
                    ' stopped the read.
                    Dim IsOptional_str As String = "NO"
                    ' Cleared only after the blanking check above, so the check sees the previous
                    ' voucher's flags. On the very first voucher the list still holds whatever it
                    ' held before this method ran. An Attendance voucher is skipped after this
                    ' point, so the voucher after it starts with an empty list.
                    Ary_TransWithoutCC_Month.Clear()
                    ' DATE is read first in the shared Try. If it is missing, the Try ends at once
                    ' and type, number and optional flag all stay empty. Such a voucher is never
                    ' recognised as Attendance and still gets a header row. SelectSingleNode
                    ' returns the first matching child, so a repeated DATE element contributes
                    ' only its first copy.
                    Try
                        'get values from xml for populating in ext view dgv
                        Date_Ext_Select = ledTag.SelectSingleNode("DATE").InnerText
                        ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL share one Try. A
                        ' missing node makes InnerText throw on Nothing, and every field after it
                        ' keeps its empty default.
                        VchType_Ext_Select = ledTag.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        ' The test uses InnerText exactly as read, without trimming or case
                        ' folding. A type such as "attendance" or one with surrounding spaces is
                        ' therefore not skipped and is written like any other voucher.
                        Try
                            ' Attendance vouchers produce no rows. Continue For leaves both Try
                            ' blocks and moves to the next voucher.
                            If VchType_Ext_Select = "Attendance" Then
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try
                        ' A missing VOUCHERNUMBER ends the shared Try here. The number stays
                        ' empty, and because ISOPTIONAL is never reached, no prefix can be added
                        ' either.
                        VchNumber_Ext_Select = ledTag.SelectSingleNode("VOUCHERNUMBER").InnerText
                        ' If ISOPTIONAL is missing, the voucher number has already been read and
                        ' stays without the prefix.
                        IsOptional_str = ledTag.SelectSingleNode("ISOPTIONAL").InnerText

                        ' The comparison ignores case, so "Yes", "YES" and "yes" all mark the
                        ' voucher optional.
                        If LCase(IsOptional_str) = LCase("Yes") Then
                            ' There is no space after the prefix: "12" becomes "(Optional)12".
                            ' Every row of this voucher, and Previous_VoucherNumber, carry the
                            ' prefixed text.
                            VchNumber_Ext_Select = "(Optional)" + VchNumber_Ext_Select
                        End If

                    Catch ex As Exception
                    End Try

                    ' Each optional field has its own Try, so a missing PARTYNAME or NARRATION
                    ' affects only that field and never the type, number or date read above.
                    ' InnerText joins the text of all descendants, so nested markup inside these
                    ' elements is flattened into one string.
                    Try
                        ' PARTYNAME is optional. Without it, column 6 stays empty.
                        PartyName_Ext_Select = ledTag.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        ' NARRATION is optional. Without it, column 7 gets Nothing.
                        Naration_Ext_Select = ledTag.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try

                    ' Only the first eight characters are used, so anything after position eight
                    ' in DATE has no effect on the displayed date.
                    Try
                        ''convert xml date to desired date format 
                        If Date_Ext_Select IsNot Nothing AndAlso Date_Ext_Select.Length >= 8 Then
                            ' DATE is read as yyyyMMdd: characters 1 to 4 are the year, 5 and 6
                            ' the month, 7 and 8 the day. The Date parsed here uses the current
                            ' culture and is overwritten by the next line. Whether it parses or
                            ' throws, Ext_Date ends as "dd <getMonthName(MM)> yyyy".
                            Ext_Date = CType(Date_Ext_Select.Substring(6, 2) + "/" + Date_Ext_Select.Substring(4, 2) + "/" + Date_Ext_Select.Substring(0, 4), Date)
                            ' Ext_Date is built from the raw substrings, not from the parsed Date,
                            ' so a day or month that the parse rejects still produces display
                            ' text. The month part is whatever getMonthName returns for the two
                            ' month digits, passed as text with any leading zero kept.
                            Ext_Date = Date_Ext_Select.Substring(6, 2) + " " + getMonthName(Date_Ext_Select.Substring(4, 2)) + " " + Date_Ext_Select.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' A DATE shorter than 8 characters, or a missing DATE, never reaches
                        ' here and leaves the date empty.
                        Ext_Date = Date_Ext_Select.Substring(6, 2) + " " + getMonthName(Date_Ext_Select.Substring(4, 2)) + " " + Date_Ext_Select.Substring(0, 4)
                    End Try
                    Try
                        ' Refresh redraws the grid at once, before the new row exists, so the
                        ' display is repainted once for every row this method adds.
                        M_DGV_DisplayExt.Refresh()
                        ' Re-applied before each added row so that every cell index written below,
                        ' up to 29, exists. The ColumnCount setter throws when the grid is
                        ' data-bound, and the Try lets the row still be added.
                        M_DGV_DisplayExt.ColumnCount = 31

                    Catch ex As Exception

                    End Try
                    ' The voucher header row is added for every voucher not skipped, even one with
                    ' no ledger lines. Such a voucher shows only date, type, number, party and
                    ' narration.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' Rows.Add with no arguments appends one empty row. Every write for this
                    ' voucher then picks its row by counting from the bottom of the grid, so the
                    ' order in which rows are added decides where each value lands.
                    M_DGV_DisplayExt.Rows.Add()
                    ' Header-row layout: 0 date, 2 voucher type, 3 number, 6 party and 7
                    ' narration. Column 1 and amount columns 4 and 5 are left for the voucher's
                    ' first entry, and columns 8 to 23 for its cost centres.
                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ext_Date
                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Ext_Select
                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_Ext_Select
                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext_Select
                    ' Narration is written only on the voucher's first row. Rows added for later
                    ' ledger lines repeat date, type, number and party but not the narration.
                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = Naration_Ext_Select

                    ' The XPath is relative and has no axis, so only LEDGERENTRIES.LIST elements
                    ' that are direct children of this voucher are listed. Deeper ones are not
                    ' found.
                    Dim childXMLNodelist1 As XmlNodeList
                    ' LEDGERENTRIES.LIST entries give only ledger name and amount. Cost-centre
                    ' columns are filled only from ALLLEDGERENTRIES.LIST entries.
                    childXMLNodelist1 = ledTag.SelectNodes("LEDGERENTRIES.LIST")
                    ' zzz1 is shared by the three entry loops of this voucher. Whichever entry
                    ' comes first, in LEDGERENTRIES, ALLLEDGERENTRIES or inventory accounting
                    ' allocations, is written onto the header row.
                    Dim zzz1 As Integer = 0

                    ' Entries are visited in document order, and each adds at most one row because
                    ' this list never produces cost-centre rows. Two entries therefore give the
                    ' header row plus one more row.
                    For Each ledTag1 As XmlNode In childXMLNodelist1
                        ' The first entry reuses the header row added above. Every later entry
                        ' gets its own row.
                        If (zzz1 = 0) Then

                            Dim LedgerName, Amount As String
                            LedgerName = ""
                            Amount = ""
                            Try
                                ' Name and amount share one Try. A missing LEDGERNAME leaves the
                                ' amount empty too, and an empty amount is written to column 5.
                                LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                ' AMOUNT is read only after LEDGERNAME succeeds. An entry with a
                                ' name but no AMOUNT keeps its name and gets an empty amount, and
                                ' that empty text falls through to column 5 because it contains no
                                ' "-".
                                Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception

                            End Try

                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                            ' The sign decides the column: text containing "-" goes to column 4
                            ' with the sign removed, and all other text goes to column 5
                            ' unchanged. Only one of the two cells is written, so the other stays
                            ' empty on a new row. Example: "-1500.00" becomes "1500.00" in column
                            ' 4, and "1500.00" goes to column 5.
                            If (Amount.Contains("-")) Then
                                ' Amount text with "=" is reduced to the part after the first "=".
                                ' A part after a second "=" is dropped.
                                If Amount.Contains("=") Then
                                    ' Ary(1) always exists here because the text contains "=".
                                    ' Example: "-X = 250" contains "-", so it takes this path.
                                    ' Ary(1) is " 250", the Replace finds no "-₹ " and leaves it
                                    ' alone, and column 4 gets " 250" with its leading space.
                                    Dim Ary = Amount.Split("=")
                                    ' Example: for text "X = -₹ 250", Ary(1) is " -₹ 250" and the
                                    ' Replace leaves " 250", keeping its leading space.
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                Else
                                    ' Replace removes every "-" in the text, not only a leading
                                    ' sign.
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                End If

                            Else
                                ' This branch gets text with no "-" at all. The Replace below
                                ' looks for " ₹ " with a space on both sides, so "X = 250" without
                                ' the currency sign keeps " 250", leading space included.
                                If Amount.Contains("=") Then
                                    Dim Ary = Amount.Split("=")
                                    ' Example: for text "X = ₹ 250", Ary(1) is " ₹ 250" and the
                                    ' Replace leaves "250".
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                Else
                                    ' Text with neither "-" nor "=" is copied verbatim, so
                                    ' "1500.00" stays "1500.00" and an empty amount writes empty
                                    ' text. Amounts are stored as text in every case, never as
                                    ' numbers.
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                End If
                            End If

                        Else

                            ' Reached by the second and later LEDGERENTRIES entries. The column
                            ' count is set again before each added row, as it was before the
                            ' header row.
                            Try
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try
                            ' The new row repeats the voucher's identifying columns so that each
                            ' ledger line can be read on its own.
                            M_DGV_DisplayExt.Rows.Add()
                            ' Date, type, number and party were read once for the voucher, so
                            ' every row of one voucher shows identical identifying text in columns
                            ' 0, 2, 3 and 6.
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ext_Date
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Ext_Select
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_Ext_Select
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext_Select

                            ' The explicit resets matter inside a loop. A VB local declared in a
                            ' loop body without an initializer keeps its value from the previous
                            ' pass, so without them a failed read would show the previous entry's
                            ' name and amount.
                            Dim LedgerName, Amount As String
                            LedgerName = ""
                            Amount = ""
                            Try
                                LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception

                            End Try

                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                            ' The amount lands on this entry's own row because that row was added
                            ' just above and no other row has been added since. The sign test and
                            ' the "=" split work as for the first entry.
                            If (Amount.Contains("-")) Then
                                If Amount.Contains("=") Then
                                    Dim Ary = Amount.Split("=")
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                End If

                            Else
                                If Amount.Contains("=") Then
                                    Dim Ary = Amount.Split("=")
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                End If
                            End If

                        End If


                        ' The count carries into the ALLLEDGERENTRIES loop below, so a voucher
                        ' whose LEDGERENTRIES list was not empty never writes an ALLLEDGERENTRIES
                        ' entry onto the header row.
                        zzz1 = zzz1 + 1

                    Next
                    'Check ALLLEDGERENTRIES.LIST node in xml response
                    Try
                        Dim xmlNodeList1 As XmlNodeList
                        ' An exception anywhere in this loop, such as a category allocation
                        ' without CATEGORY in column-wise mode, stops the remaining
                        ' ALLLEDGERENTRIES entries of this voucher. Rows already written stay.
                        xmlNodeList1 = ledTag.SelectNodes("ALLLEDGERENTRIES.LIST")
                        ' zzz1 arrives holding the LEDGERENTRIES count. Example: with two
                        ' LEDGERENTRIES entries it is 2, so even the first ALLLEDGERENTRIES entry
                        ' skips the header branch and adds its own row.
                        For Each ledTag1 As XmlNode In xmlNodeList1
                            ' The first entry of the voucher fills the header row, and any
                            ' cost-centre rows for it are added beneath that row.
                            If (zzz1 = 0) Then

                                ' Header-row case: reached only when the voucher had no
                                ' LEDGERENTRIES children. This entry's ledger name and amount then
                                ' share the row that carries the voucher's narration.
                                Dim LedgerName, Amount As String
                                LedgerName = ""
                                Amount = ""
                                Try
                                    LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If (Amount.Contains("-")) Then
                                    If Amount.Contains("=") Then
                                        Dim Ary = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else
                                    If Amount.Contains("=") Then
                                        Dim Ary = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If

                                'Bank Allocations
                                Dim bankAllocations As String
                                bankAllocations = Nothing
                                Try
                                    bankAllocations = ledTag1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try
                                ' With the box unticked, only ledger name and amount are written
                                ' for this entry.
                                If M_Chk_CostCentre1.Checked = True Then


                                    ' DB_DisplayResults is compared exactly. A value other than
                                    ' "Row-Wise" or "Column-Wise" writes no cost-centre data.
                                    If (DB_DisplayResults = "Row-Wise") Then
                                        Dim xmlNodeListForLedgerEntries1 As XmlNodeList
                                        ' Only direct CATEGORYALLOCATIONS.LIST children of this
                                        ' ledger entry are read. The same element under a
                                        ' LEDGERENTRIES entry is never looked at by this method.
                                        xmlNodeListForLedgerEntries1 = ledTag1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim count1 As Integer = 0



                                        ' count1 is read once, before any row is added for the
                                        ' categories, and on its own it decides between emptying
                                        ' this row and laying out the categories.
                                        count1 = xmlNodeListForLedgerEntries1.Count

                                        ' An entry with no category allocation has its whole row
                                        ' emptied, including date, type, number and narration when
                                        ' it is the header row. The row is kept so that RowCount
                                        ' stays in step with the RowCount - 1 writes.
                                        If count1 = 0 Then

                                            ' The emptied row still counts in RowCount. Rows for
                                            ' later entries are added below it, and the next
                                            ' voucher's flag-based blanking treats it like any
                                            ' other row of this voucher.
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(24).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(25).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(26).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(27).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(28).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""

                                        Else


                                            ' n must start at 0 for each ledger entry so the first
                                            ' category writes on this entry's own row.
                                            Dim i As Integer = 0
                                            Dim k As Integer = 0
                                            Dim n As Integer = 0
                                            ' Categories are taken in document order. k restarts
                                            ' for each one while n carries over, so where a
                                            ' category's centres land depends on how many centres
                                            ' the matched categories before it wrote.
                                            For Each ledTag2 As XmlNode In xmlNodeListForLedgerEntries1
                                                Ledger_CostCentreCategory = ""
                                                Ledger_CostCentreName = ""
                                                Ledger_CostCentreAmount = ""
                                                ' k counts the cost centres written for the current
                                                ' category. It restarts for each category, so each
                                                ' category's first centre reuses an existing row.
                                                k = 0

                                                ' The four slot names are fetched from Ary_ListOfCC
                                                ' again for each category. All categories of one
                                                ' entry are matched against the same names, as long
                                                ' as the list does not change during the run.
                                                Dim Category1, Category2, Category3, Category4 As String
                                                Category1 = Nothing
                                                Category2 = Nothing
                                                Category3 = Nothing
                                                Category4 = Nothing


                                                ' Ary_ListOfCC supplies up to four category names,
                                                ' read in order. An index past its end is skipped,
                                                ' leaving that slot Nothing so it matches no
                                                ' category name.
                                                Try
                                                    Category1 = Ary_ListOfCC(0)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Category2 = Ary_ListOfCC(1)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Category3 = Ary_ListOfCC(2)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Category4 = Ary_ListOfCC(3)
                                                Catch ex As Exception

                                                End Try
                                                ' A failure in this block, such as a missing
                                                ' CATEGORY node, skips the n update at the end for
                                                ' this category. Later categories still run.
                                                Try
                                                    ' Row-wise cost centres: n counts rows used by
                                                    ' earlier categories of this ledger, and once it
                                                    ' exceeds 1 the writes go to row RowCount - n
                                                    ' instead of the last row. Example: a first category
                                                    ' with three centres fills rows r, r+1 and r+2 and
                                                    ' sets n to 3. A second category with two centres
                                                    ' then writes its first centre on row r (RowCount -
                                                    ' 3). It adds row r+3 and writes its second centre
                                                    ' on row r+1, leaving r+3 empty, and n becomes 3 + 2
                                                    ' - 1 = 4.
                                                    If n > 1 Then
                                                        ' When no centre has failed, this entry has added n
                                                        ' - 1 rows so far, one fewer than the centres
                                                        ' counted in n. RowCount - n is therefore the
                                                        ' entry's own row, so every later category starts
                                                        ' writing on that row and fills downward.
                                                        Ledger_CostCentreCategory = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            ' Each named slot has its own four columns. Slot 1
                                                            ' is 8 to 11, slot 2 is 12 to 15, slot 3 is 16 to 19
                                                            ' and slot 4 is 20 to 23. A category matching none
                                                            ' of the four writes nothing. If a name appears
                                                            ' twice in the list, only the earlier slot is used.
                                                            If Ledger_CostCentreCategory = Category1 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                ' A missing NAME or AMOUNT in a centre stops this
                                                                ' category's remaining centres through the inner
                                                                ' Catch. The n update still runs with the centres
                                                                ' counted so far.
                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    ' NAME and AMOUNT are both read before any row is
                                                                    ' added for this centre. A centre missing either one
                                                                    ' adds no row and writes no cell before the inner
                                                                    ' Catch ends this category.
                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    ' The first centre of a category shares the current
                                                                    ' row, and each further centre adds a row at the
                                                                    ' bottom.
                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If

                                                                    ' n changes only after the whole category finishes,
                                                                    ' so nn is the same for every centre of this
                                                                    ' category. Each Rows.Add then moves the target down
                                                                    ' exactly one row: centre one goes to the entry's
                                                                    ' row, centre two to the row below it, and so on.
                                                                    Dim nn As Integer = 0
                                                                    nn = n
                                                                    ' When nn is larger than RowCount the index is out
                                                                    ' of range, and the inner Catch drops the rest of
                                                                    ' this category.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(8).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(9).Value = Ledger_CostCentreName
                                                                    ' Same sign rule as the ledger amount, shifted into
                                                                    ' this slot's columns: column 10 holds the unsigned
                                                                    ' negative amount and column 11 the other.
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            ' No row is added between the writes of one centre,
                                                                            ' so all four cells of this centre land on the same
                                                                            ' row even though RowCount - nn is computed again
                                                                            ' for each write.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(10).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(11).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    ' k rises only after every cell of a centre is
                                                                    ' written, so a centre that fails part-way, for
                                                                    ' example on an out-of-range row, is not counted in
                                                                    ' the n update.
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category2 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        ' As in slot 1, each further centre appends a row at
                                                                        ' the bottom while its cells go to RowCount - n.
                                                                        ' With n over 1 the appended row is not the one
                                                                        ' written, so it may stay empty.
                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    Dim nn As Integer = 0
                                                                    nn = n
                                                                    ' Slot 2 uses the same offset rule with columns 12
                                                                    ' to 15.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(12).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(13).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(14).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(14).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(15).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(15).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category3 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If

                                                                    Dim nn As Integer = 0
                                                                    nn = n
                                                                    ' Slot 3 uses the same offset rule with columns 16
                                                                    ' to 19.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(16).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(17).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(18).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(18).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(19).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(19).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category4 Then

                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If

                                                                    Dim nn As Integer = 0
                                                                    nn = n
                                                                    ' Slot 4 uses the same offset rule with columns 20
                                                                    ' to 23.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(20).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(21).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(22).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(22).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(23).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(23).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try

                                                    Else
                                                        ' Unlike the n > 1 path, CATEGORY is read and
                                                        ' matched here and every write targets the last row.
                                                        Ledger_CostCentreCategory = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            ' Below the n > 1 threshold every write goes to the
                                                            ' last row. Example: a first category with one
                                                            ' centre sets n to 1, so a second category's first
                                                            ' centre lands beside it on the same row. Each
                                                            ' further centre of that category adds a row and
                                                            ' writes there.
                                                            If Ledger_CostCentreCategory = Category1 Then
                                                                ' When n is 0 or 1, no earlier category of this
                                                                ' entry has added a row, unless a centre failed
                                                                ' after its row was appended. The newest row is then
                                                                ' still the entry's own row, so this path and the n
                                                                ' > 1 path both start the category on that row.
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        ' In this path each appended row is the one written
                                                                        ' next, so a category's centres stack one per row
                                                                        ' directly under the entry's row and leave no empty
                                                                        ' row between them.
                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    ' With n at most 1, slot 1 goes to the newest row,
                                                                    ' so a category that follows a single-centre
                                                                    ' category sits beside it.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category2 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        ' Second-slot centres stack the same way in columns
                                                                        ' 12 to 15. When the first slot had only one centre,
                                                                        ' this category's first centre shares the entry's
                                                                        ' row with it.
                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    ' Slot 2 columns on the newest row.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category3 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    ' Slot 3 columns on the newest row.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category4 Then

                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    ' Slot 4 columns on the newest row.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try

                                                    End If
                                                    ' n is the row offset that the next category uses.
                                                    ' The first category that writes sets it to its own
                                                    ' centre count. Each later category adds its count
                                                    ' less one, because its first centre reuses an
                                                    ' existing row. Example: counts 3 and 2 give n = 3,
                                                    ' then 4. A category that matched no slot leaves k
                                                    ' at 0 and n as it was. A missing
                                                    ' CATEGORY node throws before this point, so n is
                                                    ' not updated for that category.
                                                    If n = 0 Then
                                                        ' For the first category that writes, n becomes its
                                                        ' centre count, and n - 1 then equals the rows it
                                                        ' appended. Example: a first category that matches
                                                        ' no slot leaves n at 0, so the next matched
                                                        ' category is treated as the first.
                                                        n = k
                                                    ElseIf k > 0 Then
                                                        ' Example: n is 1 after a one-centre category, and a
                                                        ' following category with 4 centres gives n = 1 + 4
                                                        ' - 1 = 4. That category appended 3 rows, so the
                                                        ' entry has now added 3 rows and RowCount - 4 is
                                                        ' again its own row.
                                                        n = n + k - 1
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                                i = i + 4


                                            Next
                                        End If
                                    ElseIf (DB_DisplayResults = "Column-Wise") Then


                                        ' Column-wise mode ignores Ary_ListOfCC. Every category,
                                        ' whatever its name, is written into columns 8 to 11, with
                                        ' one row per cost centre.
                                        Dim xmlNodeListForLedgerEntries1 As XmlNodeList
                                        ' Column-wise mode reads the same CATEGORYALLOCATIONS.LIST
                                        ' children as row-wise mode. Only the placement differs:
                                        ' one row per centre, always in columns 8 to 11.
                                        xmlNodeListForLedgerEntries1 = ledTag1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim count1 As Integer = 0
                                        ' In this mode count1 serves only the monthly flag. An
                                        ' entry with no categories keeps its ledger name and
                                        ' amount and gets nothing else, whereas row-wise mode
                                        ' empties such a row.
                                        count1 = xmlNodeListForLedgerEntries1.Count
                                        ' Flags are recorded only when monthly mode is on.
                                        ' Otherwise the list stays empty and the next voucher
                                        ' blanks nothing.
                                        If Rb_Monthly_CCVouchers.Checked Then
                                            If count1 = 0 Then
                                                ' A "1" is recorded for each ALLLEDGERENTRIES entry
                                                ' without CATEGORYALLOCATIONS.LIST when monthly mode
                                                ' is on. The next voucher reads these flags to
                                                ' decide whether to empty that many trailing rows.
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                ' A single "0" from any entry of this voucher stops
                                                ' the next voucher from blanking any of this
                                                ' voucher's rows.
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        ' m is not reset between categories, so only the very
                                        ' first centre of this entry shares the entry's row. Every
                                        ' later centre, in any category, gets a new row.
                                        Dim m As Integer = 0
                                        ' Each category is written in full before the next is
                                        ' read, so the rows under an entry group centres by
                                        ' category in document order.
                                        For Each ledTag2 As XmlNode In xmlNodeListForLedgerEntries1
                                            Dim Category_Name, CostCentre_Name, CostCentre_Amount As String
                                            Category_Name = ""
                                            CostCentre_Name = ""
                                            CostCentre_Amount = ""
                                            ' A missing CATEGORY throws here. No Try sits inside
                                            ' this loop, so the ALLLEDGERENTRIES loop stops for
                                            ' this voucher.
                                            Category_Name = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                            Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                            xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                            ' NAME and AMOUNT are read before any row is added. A
                                            ' centre missing either one therefore adds nothing,
                                            ' but with no inner Try the exception ends this
                                            ' voucher's ALLLEDGERENTRIES loop, and the entries
                                            ' after it get no rows.
                                            For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                CostCentre_Name = ledTag21.SelectSingleNode("NAME").InnerText
                                                CostCentre_Amount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                If m = 0 Then

                                                Else


                                                    ' Rows added for extra centres carry only columns 8
                                                    ' to 11. Date, type, number and party are not copied
                                                    ' onto them.
                                                    M_DGV_DisplayExt.Rows.Add()

                                                End If
                                                ' Example: an entry with category A (two centres)
                                                ' and category B (one centre) puts A's first centre
                                                ' on the entry row, A's second on a new row and B's
                                                ' centre on another new row, three rows in all.
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category_Name
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name
                                                If (CostCentre_Amount.Contains("-")) Then
                                                    If CostCentre_Amount.Contains("=") Then
                                                        Dim Ary = CostCentre_Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                    End If

                                                Else
                                                    If CostCentre_Amount.Contains("=") Then
                                                        Dim Ary = CostCentre_Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                    End If
                                                End If
                                                m = m + 1
                                            Next

                                            ' These two members are set only after a category
                                            ' allocation has been processed in column-wise mode,
                                            ' so they keep the last such voucher's type and
                                            ' number.
                                            Previous_VoucherType = VchType_Ext_Select
                                            ' Assigned once per category, so an entry with no
                                            ' categories in this mode leaves both members holding
                                            ' whatever they held before.
                                            Previous_VoucherNumber = VchNumber_Ext_Select
                                        Next

                                    End If
                                End If
                            Else

                                ' This is a later ALLLEDGERENTRIES entry, so it gets its own row.
                                ' The cost-centre handling below then works from that row.
                                Try
                                    ' A later ALLLEDGERENTRIES entry comes here, and so does the
                                    ' first one whenever the voucher already had LEDGERENTRIES
                                    ' children.
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try
                                ' Identifying columns are repeated here as for later LEDGERENTRIES
                                ' lines, again without narration.
                                M_DGV_DisplayExt.Rows.Add()
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ext_Date
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Ext_Select
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_Ext_Select
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext_Select

                                Dim LedgerName, Amount As String
                                LedgerName = ""
                                Amount = ""
                                Try
                                    ' As in the other blocks, the empty defaults above are needed.
                                    ' This body runs once per entry, and a failed read would
                                    ' otherwise show the previous entry's ledger name and amount.
                                    LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If (Amount.Contains("-")) Then
                                    If Amount.Contains("=") Then
                                        Dim Ary = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else
                                    If Amount.Contains("=") Then
                                        Dim Ary = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If
                                'Bank Allocations
                                Dim bankAllocations As String
                                bankAllocations = Nothing
                                Try
                                    bankAllocations = ledTag1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try
                                ' Same cost-centre handling as for the first entry. Here the row
                                ' being cleared or extended is the one just added for this entry.
                                If M_Chk_CostCentre1.Checked = True Then


                                    If (DB_DisplayResults = "Row-Wise") Then
                                        Dim xmlNodeListForLedgerEntries1 As XmlNodeList
                                        xmlNodeListForLedgerEntries1 = ledTag1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim count1 As Integer = 0



                                        count1 = xmlNodeListForLedgerEntries1.Count

                                        ' Emptying this row also removes the date, type and number
                                        ' just copied onto it. The row itself remains.
                                        If count1 = 0 Then

                                            ' Example: a voucher whose second entry has no
                                            ' categories keeps a fully empty row between the rows
                                            ' of its first entry and the row of its third entry.
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(24).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(25).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(26).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(27).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(28).Value = ""
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""

                                        Else


                                            ' n, k and i restart for this entry, so rows used by
                                            ' an earlier entry's categories are never offset into.
                                            Dim i As Integer = 0
                                            Dim k As Integer = 0
                                            Dim n As Integer = 0
                                            ' The row added just above for this entry plays the
                                            ' part of the entry row. At the start of each category
                                            ' RowCount - n again points at it, so categories of
                                            ' this entry never write into rows of an earlier
                                            ' entry.
                                            For Each ledTag2 As XmlNode In xmlNodeListForLedgerEntries1
                                                Ledger_CostCentreCategory = ""
                                                Ledger_CostCentreName = ""
                                                Ledger_CostCentreAmount = ""
                                                k = 0

                                                Dim Category1, Category2, Category3, Category4 As String
                                                Category1 = Nothing
                                                Category2 = Nothing
                                                Category3 = Nothing
                                                Category4 = Nothing


                                                Try
                                                    Category1 = Ary_ListOfCC(0)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Category2 = Ary_ListOfCC(1)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Category3 = Ary_ListOfCC(2)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Category4 = Ary_ListOfCC(3)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    ' Same offset rule as above. With n over 1, writes
                                                    ' go to row RowCount - n, which can be above this
                                                    ' entry's own row once n exceeds the rows this entry
                                                    ' has added.
                                                    If n > 1 Then
                                                        Ledger_CostCentreCategory = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            If Ledger_CostCentreCategory = Category1 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        ' Trace for an entry on row r with centre counts 1,
                                                                        ' 2 and 3. The first two categories use r and r+1
                                                                        ' and leave n = 2. The third writes r, adds r+2 and
                                                                        ' writes r+1, then adds r+3 and writes r+2. That
                                                                        ' leaves r+3 empty and n = 4.
                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If

                                                                    Dim nn As Integer = 0
                                                                    nn = n
                                                                    ' nn copies n for this centre. The RowCount - nn
                                                                    ' target moves down by one row each time a row is
                                                                    ' added.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(8).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(9).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(10).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(11).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category2 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    Dim nn As Integer = 0
                                                                    nn = n
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(12).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(13).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(14).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(14).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(15).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(15).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category3 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If

                                                                    Dim nn As Integer = 0
                                                                    nn = n
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(16).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(17).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(18).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(18).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(19).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(19).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category4 Then

                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If

                                                                    Dim nn As Integer = 0
                                                                    nn = n
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(20).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(21).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(22).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(22).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(23).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(23).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try

                                                    Else
                                                        ' With n at most 1, every centre of this category
                                                        ' writes on the newest row.
                                                        Ledger_CostCentreCategory = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            ' Slot matching is by exact name against
                                                            ' Ary_ListOfCC(0) to (3), in that order.
                                                            If Ledger_CostCentreCategory = Category1 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    ' Slot 1 columns on the newest row.
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category2 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category3 Then
                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf Ledger_CostCentreCategory = Category4 Then

                                                                Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                    Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                    Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                    If k = 0 Then

                                                                    Else


                                                                        M_DGV_DisplayExt.Rows.Add()

                                                                    End If
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = Ledger_CostCentreCategory
                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = Ledger_CostCentreName
                                                                    If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Ary(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                        End If

                                                                    Else
                                                                        If Ledger_CostCentreAmount.Contains("=") Then
                                                                            Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Ary(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Ledger_CostCentreAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try

                                                    End If
                                                    ' Same n update as for the first entry. Example:
                                                    ' centre counts 1, 2 and 3 give n = 1, then 2, then
                                                    ' 4.
                                                    If n = 0 Then
                                                        n = k
                                                    ElseIf k > 0 Then
                                                        n = n + k - 1
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                                i = i + 4


                                            Next
                                        End If
                                    ElseIf (DB_DisplayResults = "Column-Wise") Then


                                        ' Column-wise handling for a later entry. It records the
                                        ' same monthly flag and writes every category into columns
                                        ' 8 to 11.
                                        Dim xmlNodeListForLedgerEntries1 As XmlNodeList
                                        xmlNodeListForLedgerEntries1 = ledTag1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim count1 As Integer = 0
                                        count1 = xmlNodeListForLedgerEntries1.Count
                                        ' Each later entry adds its own flag, so Count equals the
                                        ' number of ALLLEDGERENTRIES entries handled in
                                        ' column-wise monthly mode.
                                        If Rb_Monthly_CCVouchers.Checked Then
                                            If count1 = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")

                                            End If
                                        End If


                                        ' m restarts for each entry, so this entry's first centre
                                        ' shares the row added for the entry.
                                        Dim m As Integer = 0
                                        ' A missing CATEGORY in a later entry also throws with no
                                        ' inner Try. The remaining ALLLEDGERENTRIES entries of
                                        ' this voucher get no rows, but the inventory allocation
                                        ' loop below still runs for the voucher.
                                        For Each ledTag2 As XmlNode In xmlNodeListForLedgerEntries1
                                            Dim Category_Name, CostCentre_Name, CostCentre_Amount As String
                                            Category_Name = ""
                                            CostCentre_Name = ""
                                            CostCentre_Amount = ""
                                            Category_Name = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                            Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                            xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                            For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                CostCentre_Name = ledTag21.SelectSingleNode("NAME").InnerText
                                                CostCentre_Amount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                ' Only the first centre of this entry reuses its
                                                ' row, and later centres each add a row.
                                                If m = 0 Then

                                                Else


                                                    M_DGV_DisplayExt.Rows.Add()

                                                End If
                                                ' Every category goes to the slot 1 columns
                                                ' regardless of its name.
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category_Name
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name
                                                If (CostCentre_Amount.Contains("-")) Then
                                                    If CostCentre_Amount.Contains("=") Then
                                                        Dim Ary = CostCentre_Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                    End If

                                                Else
                                                    If CostCentre_Amount.Contains("=") Then
                                                        Dim Ary = CostCentre_Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                    End If
                                                End If
                                                m = m + 1
                                            Next

                                            ' Overwritten for each category. They end as this
                                            ' voucher's type and number.
                                            Previous_VoucherType = VchType_Ext_Select
                                            Previous_VoucherNumber = VchNumber_Ext_Select
                                        Next

                                    End If
                                End If

                            End If

                            ' Counted only when the body finishes. An exception leaves the loop
                            ' before this line, through the Catch below.
                            zzz1 = zzz1 + 1
                        Next
                    Catch ex As Exception

                    End Try
                    'Check ALLINVENTORYENTRIES.LIST node in xml response
                    Try
                        ' Both steps of the path are child steps. Allocations under every
                        ' ALLINVENTORYENTRIES.LIST child of this voucher are collected into one
                        ' list in document order.
                        Dim xmlNodeList1 As XmlNodeList
                        ' Inventory accounting allocations give ledger and amount only, never
                        ' cost-centre columns. They are read after all ledger entries, so their
                        ' rows come last for the voucher.
                        xmlNodeList1 = ledTag.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        For Each ledTag1 As XmlNode In xmlNodeList1
                            ' This reuses the header row only when the voucher had no
                            ' LEDGERENTRIES or ALLLEDGERENTRIES entries at all.
                            If (zzz1 = 0) Then

                                Dim LedgerName, Amount As String
                                LedgerName = ""
                                Amount = ""
                                Try
                                    LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                ' Same amount rule as the ledger lines: text with "-" goes
                                ' unsigned to column 4, and other text goes to column 5.
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If (Amount.Contains("-")) Then
                                    If Amount.Contains("=") Then
                                        Dim Ary = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else
                                    If Amount.Contains("=") Then
                                        Dim Ary = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If


                            Else

                                ' Every inventory allocation after the voucher's first entry of
                                ' any kind reaches this block and gets a row of its own.
                                Try
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try
                                ' Each further allocation gets its own row with the voucher's
                                ' identifying columns, without narration.
                                M_DGV_DisplayExt.Rows.Add()
                                ' Allocation rows repeat date, type, number and party. This loop
                                ' never empties rows, so they keep those cells even in row-wise
                                ' mode, where ledger entries without categories are emptied.
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ext_Date
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Ext_Select
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_Ext_Select
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext_Select

                                Dim LedgerName, Amount As String
                                LedgerName = ""
                                Amount = ""
                                Try
                                    LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                Catch ex As Exception

                                End Try

                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                If (Amount.Contains("-")) Then
                                    If Amount.Contains("=") Then
                                        Dim Ary = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                    End If

                                Else
                                    If Amount.Contains("=") Then
                                        Dim Ary = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                    End If
                                End If

                            End If

                            ' The count carries across inventory entries, so only the very first
                            ' entry of the whole voucher can take the header row.
                            zzz1 = zzz1 + 1
                        Next
                    Catch ex As Exception

                    End Try

                Next
                ' The last voucher has no following voucher to run the check above, so it is
                ' checked here.
                If Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' Example: the last voucher began at row 40, the grid holds 42 rows and every
                    ' flag is "1", so rows 41 and 40 are emptied. If the last voucher was skipped
                    ' as Attendance, the list is empty and nothing happens.
                    For i As Integer = 1 To If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                        For c As Integer = 0 To 29
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(c).Value = ""
                        Next
                    Next
                End If
                ' Leaves the list empty when the branch finishes normally, so the first blank
                ' check of the next call starts with no flags. An exception caught by the outer
                ' Catch skips this line and the flags remain.
                Ary_TransWithoutCC_Month.Clear()

            Catch ex As Exception

            End Try

        ElseIf (M_Rb_Ext_Select.Checked) Then

            ' Same handling as the all-types branch. Character code 5 would make the response fail
            ' XML parsing.
            Try
                ' Each occurrence of the character becomes one space and the cleaned text replaces
                ' the field's value, exactly as in the all-types branch.
                responseFromTallyServer = responseFromTallyServer.Replace(Convert.ToChar(5), " ")
            Catch ex As Exception

            End Try

            ' All parsing and row writing of this branch sits in this Try. An uncaught error, such
            ' as a failed fallback load or a failing header-row write, ends the branch and skips
            ' the final blank check and Clear.
            Try
                Dim tallyXmlDocument As XmlDocument
                Dim xmlNodeList As XmlNodeList


                tallyXmlDocument = New XmlDocument
                ' A parse failure, including a Nothing response, switches to the file fallback
                ' below.
                Try
                    ' StringReader feeds the in-memory text to Load. GetNewXMLFile is called and
                    ' the file path used only when this call throws.
                    tallyXmlDocument.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' Same fallback as above: GetNewXMLFile is given the response and test_Db.XML
                    ' is loaded instead. A second failure leaves through the outer Catch with no
                    ' rows.
                    GetNewXMLFile(responseFromTallyServer)
                    ' The fixed subpath under pfFolderPath is the same one the all-types branch
                    ' uses, so both branches read the same file on fallback.
                    tallyXmlDocument.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                ' Absolute path, so it is evaluated from the document root. No matches means no
                ' rows.
                xmlNodeList = tallyXmlDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' Prev_FirstRow is moved for every voucher, matched or not, just before the type
                ' loop. After an unmatched voucher, RowCount - Prev_FirstRow is therefore 0.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount

                ' Every voucher is parsed, but rows are added only when its type matches a checked
                ' item below.
                For Each ledTag As XmlNode In xmlNodeList
                    Try
                        ' Same blanking rule as the all-types branch. The flags come from the
                        ' previous voucher, whether or not that voucher matched a checked type.
                        If Ary_TransWithoutCC_Month.Contains("0") Then

                        Else
                            'hide all blank rows for respective column-wise vouchers
                            Dim HideBlankRows As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                            ' Empties cells 0 to 29 of that voucher's rows without removing them,
                            ' so RowCount and the RowCount - 1 targets stay aligned.
                            For i = 1 To HideBlankRows
                                ' Example: Prev_FirstRow is 5 and RowCount is 9, so HideBlankRows
                                ' is 4 and rows 8, 7, 6 and 5 are emptied. These are the rows the
                                ' previous voucher added, counting every checked item it matched.
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(0).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(6).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(7).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(8).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(9).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(10).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(11).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(12).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(13).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(14).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(15).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(16).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(17).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(18).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(19).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(20).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(21).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(22).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(23).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(28).Value = ""
                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - i).Cells(29).Value = ""

                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    Dim Date_Ext_Select As String = ""
                    Dim VchType_Ext_Select As String = ""
                    Dim VchNumber_Ext_Select As String = ""
                    Dim PartyName_Ext_Select As String = ""
                    Dim Naration_Ext_Select As String = Nothing
                    ' Ext_Date stays Nothing unless DATE has at least eight characters, and in
                    ' that case column 0 of each row for this voucher receives Nothing.
                    Dim Ext_Date As String = Nothing
                    Dim Ledger_CostCentreCategory As String = Nothing
                    Dim Ledger_CostCentreName As String = Nothing
                    Dim Ledger_CostCentreAmount As String = Nothing
                    Dim IsOptional_str As String = "NO"
                    ' This runs even for vouchers whose type is not selected. An unselected
                    ' voucher therefore leaves the list empty, and the voucher after it blanks
                    ' nothing.
                    Ary_TransWithoutCC_Month.Clear()
                    ' DATE and VOUCHERTYPENAME are read before the Attendance test. A voucher
                    ' missing VOUCHERTYPENAME keeps an empty type, passes the Attendance test and
                    ' goes on to the type matching with that empty type.
                    Try
                        'get values from xml for populating in ext view dgv
                        Date_Ext_Select = ledTag.SelectSingleNode("DATE").InnerText
                        ' These fields share one Try. A missing node leaves it and every field
                        ' after it at the empty default.
                        VchType_Ext_Select = ledTag.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        Try
                            ' Attendance vouchers are skipped before any type matching. Continue
                            ' For here moves to the next voucher, not the next checked type.
                            If VchType_Ext_Select = "Attendance" Then
                                ' This test is exact and case-sensitive, while the type matching
                                ' further down ignores case, so "ATTENDANCE" can still be written
                                ' if a checked item matches it.
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try

                        ' A voucher missing VOUCHERNUMBER keeps an empty number and is never
                        ' marked optional, because the Try ends before ISOPTIONAL is read.
                        VchNumber_Ext_Select = ledTag.SelectSingleNode("VOUCHERNUMBER").InnerText
                        ' Without ISOPTIONAL, the number is already set and keeps no prefix.
                        IsOptional_str = ledTag.SelectSingleNode("ISOPTIONAL").InnerText

                        ' The comparison ignores case. "Yes" in any case adds the "(Optional)"
                        ' prefix with no space.
                        If LCase(IsOptional_str) = LCase("Yes") Then
                            ' Example: number "7" with ISOPTIONAL "YES" becomes "(Optional)7", and
                            ' that text goes into column 3 of every row of this voucher.
                            VchNumber_Ext_Select = "(Optional)" + VchNumber_Ext_Select
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        ' The party name goes into column 6 of every row of this voucher, header
                        ' and later rows alike. Without PARTYNAME that column keeps the empty
                        ' default.
                        PartyName_Ext_Select = ledTag.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try

                    Try
                        Naration_Ext_Select = ledTag.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ''convert xml date to desired date format 
                        If Date_Ext_Select IsNot Nothing AndAlso Date_Ext_Select.Length >= 8 Then
                            ' Same yyyyMMdd reading as the all-types branch. The parsed Date is
                            ' discarded and Ext_Date becomes "dd <getMonthName(MM)> yyyy" either
                            ' way.
                            Ext_Date = CType(Date_Ext_Select.Substring(6, 2) + "/" + Date_Ext_Select.Substring(4, 2) + "/" + Date_Ext_Select.Substring(0, 4), Date)
                            ' Day and year are taken straight from the text, so leading zeros
                            ' stay: a day of "05" is shown as "05".
                            Ext_Date = Date_Ext_Select.Substring(6, 2) + " " + getMonthName(Date_Ext_Select.Substring(4, 2)) + " " + Date_Ext_Select.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' A DATE shorter than 8 characters, or a missing DATE, never reaches
                        ' here.
                        Ext_Date = Date_Ext_Select.Substring(6, 2) + " " + getMonthName(Date_Ext_Select.Substring(4, 2)) + " " + Date_Ext_Select.Substring(0, 4)
                    End Try

                    ' Each checked item is tested on its own, so a type name checked twice writes
                    ' the voucher twice.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' The checked items are tried in their list order. With none checked, Count -
                    ' 1 is -1, the body never runs and no voucher of this response is written.
                    For vchTypeIndex = 0 To M_Chk_Ext_VchType.CheckedItems.Count - 1
                        ' The type must equal the checked item ignoring case, and SelectedVoucher1
                        ' must also contain that item. And is not short-circuiting, so both sides
                        ' are always evaluated.
                        If SelectedVoucher1.Contains(M_Chk_Ext_VchType.CheckedItems(vchTypeIndex).ToString) And LCase(VchType_Ext_Select) = LCase(M_Chk_Ext_VchType.CheckedItems(vchTypeIndex).ToString) Then



                            Try
                                ' Refresh repaints the grid at once, before this voucher's header
                                ' row is added.
                                M_DGV_DisplayExt.Refresh()
                                ' Re-applied before each added row so that cell indexes up to 29
                                ' exist. A data-bound grid throws on this setter and the Try lets
                                ' the row still be added.
                                M_DGV_DisplayExt.ColumnCount = 31

                            Catch ex As Exception

                            End Try

                            ' The header row is added for every matching voucher, even one with no
                            ' ledger lines.
                            M_DGV_DisplayExt.Rows.Add()
                            ' These writes and the Rows.Add above are not in a Try, so a failure
                            ' here reaches the branch's outer Catch and ends the whole run.
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ext_Date
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Ext_Select
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_Ext_Select
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext_Select
                            ' As in the all-types branch, narration is written only on the
                            ' voucher's first row.
                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = Naration_Ext_Select

                            Dim childXMLNodelist As XmlNodeList
                            ' LEDGERENTRIES.LIST entries give ledger name and amount only, never
                            ' cost-centre columns.
                            childXMLNodelist = ledTag.SelectNodes("LEDGERENTRIES.LIST")
                            ' zzz is local to this match and shared by the three entry loops. The
                            ' first entry found in any of them fills the header row.
                            Dim zzz As Integer = 0
                            ' Entries are visited in document order, and each adds at most one row
                            ' here because LEDGERENTRIES never produces cost-centre rows.
                            For Each ledTag1 As XmlNode In childXMLNodelist
                                ' The first entry reuses the header row, and later entries each
                                ' add a row.
                                If (zzz = 0) Then

                                    ' Runs only for the voucher's first entry of any kind and
                                    ' writes onto the header row, beside the narration.
                                    Dim LedgerName, Amount As String
                                    LedgerName = ""
                                    Amount = ""
                                    Try
                                        LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try

                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    ' Text with "-" goes unsigned to column 4, and other text goes
                                    ' to column 5 as it is. Text with "=" keeps only the part
                                    ' after the first "=".
                                    If (Amount.Contains("-")) Then
                                        If Amount.Contains("=") Then
                                            Dim Ary = Amount.Split("=")
                                            ' Example: "A = -₹ 80" splits into "A " and " -₹ 80".
                                            ' Removing "-₹ " leaves " 80", which goes into column
                                            ' 4 with its leading space.
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Ary = Amount.Split("=")
                                            ' Example: "A = ₹ 80" gives " ₹ 80" after the split
                                            ' and "80" once " ₹ " is removed.
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If

                                Else
                                    ' ColumnCount is set again before the row is added. The Try
                                    ' absorbs the throw from a data-bound grid.
                                    Try
                                        ' Reached by the later LEDGERENTRIES entries of a matched
                                        ' voucher, each of which gets its own row.
                                        M_DGV_DisplayExt.Refresh()
                                        M_DGV_DisplayExt.ColumnCount = 31

                                    Catch ex As Exception

                                    End Try

                                    ' Later ledger lines repeat date, type, number and party but
                                    ' not the narration.
                                    M_DGV_DisplayExt.Rows.Add()
                                    ' The identifying values were computed once for the voucher,
                                    ' so every row made for it, including a second copy when a
                                    ' type is checked twice, shows the same date, type, number and
                                    ' party.
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ext_Date
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Ext_Select
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_Ext_Select
                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext_Select


                                    ' Reset on each pass because a VB local declared in a loop
                                    ' body keeps its previous value when it has no initializer. A
                                    ' failed read therefore writes empty text, not the last
                                    ' entry's values.
                                    Dim LedgerName, Amount As String
                                    LedgerName = ""
                                    Amount = ""
                                    Try
                                        LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception

                                    End Try

                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                    If (Amount.Contains("-")) Then
                                        If Amount.Contains("=") Then
                                            Dim Ary = Amount.Split("=")
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If

                                    Else
                                        If Amount.Contains("=") Then
                                            Dim Ary = Amount.Split("=")
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If

                                End If


                                ' The count carries into ALLLEDGERENTRIES, so those entries go
                                ' onto the header row only when LEDGERENTRIES was empty.
                                zzz = zzz + 1

                            Next

                            'Check ALLLEDGERENTRIES.LIST node in xml response
                            Try

                                Dim xmlNodeList1 As XmlNodeList
                                ' An exception inside this loop stops the remaining
                                ' ALLLEDGERENTRIES entries of this voucher. The inventory loop
                                ' below still runs.
                                xmlNodeList1 = ledTag.SelectNodes("ALLLEDGERENTRIES.LIST")
                                ' zzz carries the LEDGERENTRIES count into this loop, so this list
                                ' starts on the header row only when that count is 0. Example: one
                                ' LEDGERENTRIES entry makes zzz 1, and every entry here then adds
                                ' its own row.
                                For Each ledTag1 As XmlNode In xmlNodeList1
                                    ' The first entry of the voucher fills the header row, and its
                                    ' cost-centre rows are built beneath it.
                                    If (zzz = 0) Then

                                        Dim LedgerName, Amount As String
                                        LedgerName = ""
                                        Amount = ""
                                        Try
                                            LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                        If (Amount.Contains("-")) Then
                                            If Amount.Contains("=") Then
                                                Dim Ary = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If

                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Ary = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If

                                        'Bank Allocations
                                        Dim bankAllocations As String
                                        bankAllocations = Nothing
                                        Try
                                            bankAllocations = ledTag1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' With the box unticked, only ledger name and amount are
                                        ' written.
                                        If M_Chk_CostCentre1.Checked = True Then


                                            ' DB_DisplayResults must equal "Row-Wise" or
                                            ' "Column-Wise" exactly, or no cost-centre data is
                                            ' written.
                                            If (DB_DisplayResults = "Row-Wise") Then
                                                Dim xmlNodeListForLedgerEntries1 As XmlNodeList
                                                ' Categories are looked up only under
                                                ' ALLLEDGERENTRIES entries. The same element under a
                                                ' LEDGERENTRIES entry is never read.
                                                xmlNodeListForLedgerEntries1 = ledTag1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim count1 As Integer = 0



                                                count1 = xmlNodeListForLedgerEntries1.Count

                                                ' No category allocation means the whole row is
                                                ' emptied, including the header fields when this is
                                                ' the header row. The row is kept so RowCount stays
                                                ' aligned.
                                                If count1 = 0 Then

                                                    ' The row is emptied but stays in the grid, so later
                                                    ' centre rows and later entries are added below it,
                                                    ' and the next voucher's blank check counts it.
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(24).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(25).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(26).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(27).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(28).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""

                                                Else


                                                    ' i, k and n restart for each ledger entry. n = 0
                                                    ' makes the first category write on this entry's
                                                    ' row.
                                                    Dim i As Integer = 0
                                                    Dim k As Integer = 0
                                                    Dim n As Integer = 0
                                                    ' Categories are processed in document order and n
                                                    ' carries between them. A category's first centre
                                                    ' lands on the entry's row, and its later centres
                                                    ' fill the rows beneath.
                                                    For Each ledTag2 As XmlNode In xmlNodeListForLedgerEntries1
                                                        Ledger_CostCentreCategory = ""
                                                        Ledger_CostCentreName = ""
                                                        Ledger_CostCentreAmount = ""
                                                        ' k restarts for each category, which lets every
                                                        ' category's first centre write without adding a
                                                        ' row.
                                                        k = 0

                                                        Dim Category1, Category2, Category3, Category4 As String
                                                        Category1 = Nothing
                                                        Category2 = Nothing
                                                        Category3 = Nothing
                                                        Category4 = Nothing


                                                        ' Up to four category names come from Ary_ListOfCC.
                                                        ' A shorter list leaves the remaining slots Nothing,
                                                        ' and no category matches them.
                                                        Try
                                                            Category1 = Ary_ListOfCC(0)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Category2 = Ary_ListOfCC(1)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Category3 = Ary_ListOfCC(2)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Category4 = Ary_ListOfCC(3)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            ' Same offset rule as the all-types branch: above 1,
                                                            ' writes go to row RowCount - n. Example: after a
                                                            ' three-centre category, n is 3 and the next
                                                            ' category starts three rows up from the bottom.
                                                            If n > 1 Then
                                                                ' CATEGORY is read inside the outer Try. If it is
                                                                ' missing, this category writes nothing and n is not
                                                                ' updated.
                                                                Ledger_CostCentreCategory = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If Ledger_CostCentreCategory = Category1 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            ' Both reads happen before any row is added for this
                                                                            ' centre. A centre missing NAME or AMOUNT adds no
                                                                            ' row, and the inner Catch then ends this category.
                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            ' The first centre of each category shares a row,
                                                                            ' and each further centre adds a row at the bottom.
                                                                            If k = 0 Then

                                                                            Else


                                                                                ' Trace with counts 2 and 2 on entry row r. The
                                                                                ' first category fills r and r+1. The second writes
                                                                                ' r, then adds r+2 and writes r+1, so r+2 is left
                                                                                ' empty and n becomes 3.
                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If

                                                                            ' Once rows are added the RowCount - nn target moves
                                                                            ' down one row per centre. Out-of-range indexes are
                                                                            ' dropped by the inner Catch.
                                                                            Dim nn As Integer = 0
                                                                            nn = n
                                                                            ' With n = 2 and the entry occupying rows r and r+1,
                                                                            ' RowCount - 2 is r. The first centre of this
                                                                            ' category therefore sits beside the first
                                                                            ' category's first centre.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(8).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(9).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(10).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(11).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category2 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            Dim nn As Integer = 0
                                                                            nn = n
                                                                            ' Slot 2 columns 12 to 15 at the same offset row.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(12).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(13).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(14).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(14).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(15).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(15).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category3 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If

                                                                            Dim nn As Integer = 0
                                                                            nn = n
                                                                            ' Slot 3 columns 16 to 19 at the same offset row.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(16).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(17).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(18).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(18).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(19).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(19).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category4 Then

                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If

                                                                            Dim nn As Integer = 0
                                                                            nn = n
                                                                            ' Slot 4 columns 20 to 23 at the same offset row.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(20).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(21).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(22).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(22).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(23).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(23).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try

                                                            Else
                                                                ' With n at most 1 every centre is written on the
                                                                ' newest row.
                                                                Ledger_CostCentreCategory = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    ' A category name matching no list entry writes
                                                                    ' nothing and leaves k at 0.
                                                                    If Ledger_CostCentreCategory = Category1 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                ' In this path the newly added row is the one
                                                                                ' written, so the centres of one category stack
                                                                                ' directly, one per row, below the entry's row.
                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            ' Slot 1 columns 8 to 11 on the newest row.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category2 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            ' Slot 2 columns 12 to 15 on the newest row.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category3 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            ' Slot 3 columns 16 to 19 on the newest row.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category4 Then

                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            ' Slot 4 columns 20 to 23 on the newest row.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try

                                                            End If
                                                            ' The first category that writes sets n to its
                                                            ' centre count. Each later one adds its count less
                                                            ' one. Example: counts 2 and 2 give n = 2, then 3.
                                                            If n = 0 Then
                                                                ' Example: counts 1 and 1 give n = 1 and then 1 + 1
                                                                ' - 1 = 1. Both categories sit on the entry's own
                                                                ' row in different slot columns, and n never passes
                                                                ' the threshold.
                                                                n = k
                                                            ElseIf k > 0 Then
                                                                n = n + k - 1
                                                            End If
                                                        Catch ex As Exception
                                                        End Try

                                                        i = i + 4


                                                    Next
                                                End If
                                            ElseIf (DB_DisplayResults = "Column-Wise") Then


                                                ' Column-wise mode writes every category into
                                                ' columns 8 to 11 with one row per cost centre,
                                                ' whatever names Ary_ListOfCC holds.
                                                Dim xmlNodeListForLedgerEntries1 As XmlNodeList
                                                xmlNodeListForLedgerEntries1 = ledTag1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim count1 As Integer = 0
                                                ' In this mode count1 serves only the monthly flag.
                                                ' With no categories, the row keeps its ledger name
                                                ' and amount and nothing else is written to it.
                                                count1 = xmlNodeListForLedgerEntries1.Count
                                                ' Monthly mode records one flag per entry. "1" means
                                                ' no category allocation, and the next voucher may
                                                ' blank that many trailing rows.
                                                If Rb_Monthly_CCVouchers.Checked Then
                                                    ' Flags are added once for each checked item the
                                                    ' voucher matches, so a voucher written twice
                                                    ' records each entry's flag twice. The count that
                                                    ' drives blanking still covers all rows added for
                                                    ' it, both copies included.
                                                    If count1 = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If


                                                ' m is shared by all categories of this entry, so
                                                ' only the first centre of all shares the entry's
                                                ' row.
                                                Dim m As Integer = 0
                                                For Each ledTag2 As XmlNode In xmlNodeListForLedgerEntries1
                                                    Dim Category_Name, CostCentre_Name, CostCentre_Amount As String
                                                    Category_Name = ""
                                                    CostCentre_Name = ""
                                                    CostCentre_Amount = ""
                                                    ' A missing CATEGORY throws with no inner Try, and
                                                    ' the ALLLEDGERENTRIES loop ends for this voucher.
                                                    Category_Name = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                    Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                    xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                    ' Example: three categories with one centre each
                                                    ' give the entry's row plus two new rows, each
                                                    ' holding one category in columns 8 to 11.
                                                    For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                        CostCentre_Name = ledTag21.SelectSingleNode("NAME").InnerText
                                                        CostCentre_Amount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                        ' Later centres each add a row carrying only columns
                                                        ' 8 to 11.
                                                        If m = 0 Then

                                                        Else


                                                            M_DGV_DisplayExt.Rows.Add()

                                                        End If
                                                        ' Category name and centre name always go to the
                                                        ' slot 1 columns in this mode.
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category_Name
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name
                                                        If (CostCentre_Amount.Contains("-")) Then
                                                            If CostCentre_Amount.Contains("=") Then
                                                                Dim Ary = CostCentre_Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                            End If

                                                        Else
                                                            If CostCentre_Amount.Contains("=") Then
                                                                Dim Ary = CostCentre_Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                            End If
                                                        End If
                                                        m = m + 1
                                                    Next

                                                    ' These are set only when a category allocation is
                                                    ' processed, so they keep the last such voucher.
                                                    Previous_VoucherType = VchType_Ext_Select
                                                    Previous_VoucherNumber = VchNumber_Ext_Select
                                                Next

                                            End If
                                        End If
                                    Else

                                        ' This is a later ALLLEDGERENTRIES entry, so a new row is
                                        ' prepared for it.
                                        Try
                                            ' Later ALLLEDGERENTRIES entries of a matched voucher
                                            ' come here, and so does its first one whenever
                                            ' LEDGERENTRIES was not empty.
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31


                                        Catch ex As Exception

                                        End Try

                                        ' Identifying columns are repeated without narration.
                                        M_DGV_DisplayExt.Rows.Add()
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ext_Date
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Ext_Select
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_Ext_Select
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext_Select

                                        Dim LedgerName, Amount As String
                                        LedgerName = ""
                                        Amount = ""
                                        Try
                                            LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        ' Name and amount share one Try above. A missing
                                        ' LEDGERNAME leaves the amount empty, and the empty amount
                                        ' goes to column 5.
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                        If (Amount.Contains("-")) Then
                                            If Amount.Contains("=") Then
                                                Dim Ary = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If

                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Ary = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If
                                        'Bank Allocations
                                        Dim bankAllocations As String
                                        bankAllocations = Nothing
                                        Try
                                            bankAllocations = ledTag1.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' Same cost-centre handling as the first entry, working
                                        ' from the row just added.
                                        If M_Chk_CostCentre1.Checked = True Then


                                            ' Row-wise mode: named categories are spread across
                                            ' slot columns, and extra centres add rows.
                                            If (DB_DisplayResults = "Row-Wise") Then
                                                Dim xmlNodeListForLedgerEntries1 As XmlNodeList
                                                xmlNodeListForLedgerEntries1 = ledTag1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim count1 As Integer = 0



                                                count1 = xmlNodeListForLedgerEntries1.Count

                                                ' Emptying this row also removes the identifying
                                                ' columns just copied onto it. The row stays.
                                                If count1 = 0 Then

                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(24).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(25).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(26).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(27).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(28).Value = ""
                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""

                                                Else


                                                    ' i, k and n restart for this entry, so offsets
                                                    ' never reach rows that belong to an earlier entry's
                                                    ' categories through n alone.
                                                    Dim i As Integer = 0
                                                    Dim k As Integer = 0
                                                    Dim n As Integer = 0
                                                    ' This later entry's categories are laid out against
                                                    ' the row added for it just above. At the start of
                                                    ' each category, RowCount - n again names that row
                                                    ' when no centre has failed.
                                                    For Each ledTag2 As XmlNode In xmlNodeListForLedgerEntries1
                                                        Ledger_CostCentreCategory = ""
                                                        Ledger_CostCentreName = ""
                                                        Ledger_CostCentreAmount = ""
                                                        k = 0

                                                        Dim Category1, Category2, Category3, Category4 As String
                                                        Category1 = Nothing
                                                        Category2 = Nothing
                                                        Category3 = Nothing
                                                        Category4 = Nothing


                                                        Try
                                                            Category1 = Ary_ListOfCC(0)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Category2 = Ary_ListOfCC(1)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Category3 = Ary_ListOfCC(2)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Category4 = Ary_ListOfCC(3)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            ' Same threshold as above: n over 1 moves the writes
                                                            ' to row RowCount - n.
                                                            If n > 1 Then
                                                                Ledger_CostCentreCategory = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If Ledger_CostCentreCategory = Category1 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If

                                                                            ' Example: with n = 3 and rows r to r+2 in use, the
                                                                            ' first centre lands on r. The next adds r+3 and
                                                                            ' lands on r+1.
                                                                            Dim nn As Integer = 0
                                                                            nn = n
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(8).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(9).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(10).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(11).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category2 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            Dim nn As Integer = 0
                                                                            nn = n
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(12).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(13).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(14).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(14).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(15).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(15).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category3 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If

                                                                            Dim nn As Integer = 0
                                                                            nn = n
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(16).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(17).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(18).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(18).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(19).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(19).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category4 Then

                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If

                                                                            Dim nn As Integer = 0
                                                                            nn = n
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(20).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(21).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(22).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(22).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(23).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - nn).Cells(23).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try

                                                            Else
                                                                ' At or below the threshold, every write targets the
                                                                ' newest row.
                                                                Ledger_CostCentreCategory = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If Ledger_CostCentreCategory = Category1 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            ' Slot 1 columns 8 to 11 on the newest row.
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category2 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category3 Then
                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf Ledger_CostCentreCategory = Category4 Then

                                                                        Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                                        xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                                            Ledger_CostCentreName = ledTag21.SelectSingleNode("NAME").InnerText
                                                                            Ledger_CostCentreAmount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                                            If k = 0 Then

                                                                            Else


                                                                                M_DGV_DisplayExt.Rows.Add()

                                                                            End If
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = Ledger_CostCentreCategory
                                                                            M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = Ledger_CostCentreName
                                                                            If (Ledger_CostCentreAmount.Contains("-")) Then
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Ary(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Ledger_CostCentreAmount.Replace("-", "")
                                                                                End If

                                                                            Else
                                                                                If Ledger_CostCentreAmount.Contains("=") Then
                                                                                    Dim Ary = Ledger_CostCentreAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Ary(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Ledger_CostCentreAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try

                                                            End If
                                                            ' n grows by each category's centre count less one.
                                                            ' A category with no matched centres leaves n as
                                                            ' it was.
                                                            If n = 0 Then
                                                                ' Example: counts 3 and 1 give n = 3 and then 3 + 1
                                                                ' - 1 = 3. The second category's single centre lands
                                                                ' on RowCount - 3, which is the entry's own row.
                                                                n = k
                                                            ElseIf k > 0 Then
                                                                n = n + k - 1
                                                            End If
                                                        Catch ex As Exception
                                                        End Try

                                                        i = i + 4


                                                    Next
                                                End If
                                            ElseIf (DB_DisplayResults = "Column-Wise") Then


                                                ' Column-wise handling for a later entry: one flag
                                                ' in monthly mode, and every category in columns 8
                                                ' to 11.
                                                Dim xmlNodeListForLedgerEntries1 As XmlNodeList
                                                xmlNodeListForLedgerEntries1 = ledTag1.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim count1 As Integer = 0
                                                count1 = xmlNodeListForLedgerEntries1.Count
                                                ' Each entry adds its own flag, so Count equals the
                                                ' entries handled in this mode for this voucher.
                                                If Rb_Monthly_CCVouchers.Checked Then
                                                    If count1 = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")

                                                    End If
                                                End If
                                                ' m restarts for each entry, so its first centre
                                                ' shares the row added for the entry.
                                                Dim m As Integer = 0
                                                For Each ledTag2 As XmlNode In xmlNodeListForLedgerEntries1
                                                    Dim Category_Name, CostCentre_Name, CostCentre_Amount As String
                                                    Category_Name = ""
                                                    CostCentre_Name = ""
                                                    CostCentre_Amount = ""
                                                    ' A missing CATEGORY here has no inner Try, so the
                                                    ' remaining ALLLEDGERENTRIES entries of this matched
                                                    ' voucher get no rows. Its inventory allocations are
                                                    ' still read below.
                                                    Category_Name = ledTag2.SelectSingleNode("CATEGORY").InnerText
                                                    Dim xmlNodeListForLedgerEntries11 As XmlNodeList
                                                    xmlNodeListForLedgerEntries11 = ledTag2.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                    For Each ledTag21 As XmlNode In xmlNodeListForLedgerEntries11

                                                        CostCentre_Name = ledTag21.SelectSingleNode("NAME").InnerText
                                                        CostCentre_Amount = ledTag21.SelectSingleNode("AMOUNT").InnerText


                                                        ' Each centre after the first adds a row at the
                                                        ' bottom.
                                                        If m = 0 Then

                                                        Else


                                                            M_DGV_DisplayExt.Rows.Add()

                                                        End If
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category_Name
                                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CostCentre_Name
                                                        If (CostCentre_Amount.Contains("-")) Then
                                                            If CostCentre_Amount.Contains("=") Then
                                                                Dim Ary = CostCentre_Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Ary(1).Replace("-₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = CostCentre_Amount.Replace("-", "")
                                                            End If

                                                        Else
                                                            If CostCentre_Amount.Contains("=") Then
                                                                Dim Ary = CostCentre_Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Ary(1).Replace(" ₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = CostCentre_Amount
                                                            End If
                                                        End If
                                                        m = m + 1
                                                    Next

                                                    ' Overwritten for each category, ending with this
                                                    ' voucher's type and number.
                                                    Previous_VoucherType = VchType_Ext_Select
                                                    Previous_VoucherNumber = VchNumber_Ext_Select
                                                Next

                                            End If
                                        End If

                                    End If

                                    ' Counted only after the body finishes. An exception leaves
                                    ' the loop through the Catch below.
                                    zzz = zzz + 1
                                Next
                            Catch ex As Exception

                            End Try

                            'Check ALLINVENTORYENTRIES.LIST node in xml response
                            Try
                                ' Both steps are child steps, so allocations under every inventory
                                ' entry of this voucher are collected into one list in document
                                ' order.
                                Dim xmlNodeList1 As XmlNodeList
                                ' Inventory accounting allocations come last for the voucher and
                                ' never get cost-centre columns.
                                xmlNodeList1 = ledTag.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                ' Each allocation adds at most one row, carrying ledger name and
                                ' amount and never cost-centre columns.
                                For Each ledTag1 As XmlNode In xmlNodeList1
                                    ' This reuses the header row only when the voucher had no
                                    ' ledger entries of either kind.
                                    If (zzz = 0) Then

                                        Dim LedgerName, Amount As String
                                        LedgerName = ""
                                        Amount = ""
                                        Try
                                            LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        ' Amounts follow the same sign and "=" rules as the ledger
                                        ' lines.
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                        If (Amount.Contains("-")) Then
                                            If Amount.Contains("=") Then
                                                Dim Ary = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If

                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Ary = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If


                                    Else
                                        ' ColumnCount is set again before the row is added. The
                                        ' Try absorbs the throw from a data-bound grid.
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31

                                        Catch ex As Exception

                                        End Try
                                        ' Each further allocation gets its own row with date,
                                        ' type, number and party, without narration.
                                        M_DGV_DisplayExt.Rows.Add()
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Ext_Date
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VchType_Ext_Select
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = VchNumber_Ext_Select
                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName_Ext_Select

                                        Dim LedgerName, Amount As String
                                        LedgerName = ""
                                        Amount = ""
                                        Try
                                            LedgerName = ledTag1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = ledTag1.SelectSingleNode("AMOUNT").InnerText

                                        Catch ex As Exception

                                        End Try

                                        M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedgerName
                                        If (Amount.Contains("-")) Then
                                            If Amount.Contains("=") Then
                                                Dim Ary = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Ary(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                            End If

                                        Else
                                            If Amount.Contains("=") Then
                                                Dim Ary = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Ary(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows.Item(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                            End If
                                        End If

                                    End If


                                    ' The count carries across inventory entries, so only the
                                    ' voucher's very first entry takes the header row.
                                    zzz = zzz + 1
                                Next
                            Catch ex As Exception

                            End Try


                        End If

                    Next

                Next
                ' The last voucher has no following voucher to run the check above, so it is
                ' checked here.
                If Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' Example: the last voucher began at row 20, the grid holds 23 rows and the
                    ' list holds "1" and "1", so rows 22, 21 and 20 are emptied. If the last
                    ' voucher matched no checked type, the list is empty and nothing is emptied.
                    For i As Integer = 1 To If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                        For c As Integer = 0 To 29
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(c).Value = ""
                        Next
                    Next
                End If
                ' Empties the list when the branch completes. If the outer Catch is reached first,
                ' this line is skipped and the last voucher's flags stay for the next call.
                Ary_TransWithoutCC_Month.Clear()
            Catch ex As Exception

            End Try

        End If
    End Sub
End Class
