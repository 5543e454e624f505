' Turns the voucher export held in responseFromTallyServer into rows of DGV_DisplayMonthWise. The
' text is first cleaned of line-break entities, quotes and U+0005, then loaded as XML, with a
' fixed file as the fallback after GetNewXMLFile. Each VOUCHER under the collection path gets a
' header row. The remaining ledger entries, all-ledger entries and inventory accounting
' allocations follow as further rows. Bill allocations are laid out either in six-column groups
' across a row or as extra rows down the grid. The option controls, Chk_Ext_VchType1,
' SelectedVoucher2 and Chk_BillWise2 are only read here, so they must be set before the call.
' AddedRowCnt and the three AddedBillwise strings are reset for each voucher and then decide, at
' labels 3 and 4, whether that voucher's trailing rows are blanked.
Imports System.Text.RegularExpressions
Imports System.Management
Imports System.IO
Imports System.Xml
Partial Public Class Frm_BillWiseTrans
    Inherits Form

    ''' <summary>
    ''' Parses the voucher collection in responseFromTallyServer and appends rows to
    ''' DGV_DisplayMonthWise; rows already in the grid are not cleared. Rb_Ext_All1 lists every
    ''' voucher except Attendance. Rb_Ext_Select1 lists only the types checked in Chk_Ext_VchType1
    ''' and turns payroll vouchers into pay head rows. With neither option checked, only the text
    ''' cleanup runs. Columns are: 0 date, 1 ledger or pay head, 2 voucher type, 3 voucher number, 4
    ''' minus-signed amount, 5 other amount, 6 party, 7 narration, 8 onward bill allocations. Errors
    ''' are swallowed field by field or block by block.
    ''' </summary>
    Private Sub Optimise_Code4()
        ' For a String, "= Nothing" is also true when the text is empty, so an empty response
        ' stops here too, after the progress bar is ended.
        If responseFromTallyServer = Nothing Then
            ' EndProgressBar is called only on this early exit; the paths that parse the response
            ' return without calling it.
            EndProgressBar()
            ' Leaving here also skips the per-voucher resets, so AddedRowCnt and the three
            ' AddedBillwise strings keep whatever an earlier call left in them.
            Exit Sub
        End If

        ' If this block fails, responseFromTallyServer stays exactly as received, and the U+0005
        ' step below still runs on it.
        Try
            Dim input As String = responseFromTallyServer
            ' Encoded CR/LF pairs, lone CR or LF, and &quot; are deleted from the raw text before
            ' parsing, so names and narration come out on one line and without double quotes.
            ' Deleting &quot; instead of decoding it drops the quote entirely: 12&quot; reads as
            ' 12. The pair is listed first so it is removed in one match.
            Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
            ' The pattern matches the entity text itself, so an actual CR or LF character already
            ' in the string is not matched and stays.
            Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)
            ' Each match is replaced with nothing, so "Line1&#13;&#10;Line2" becomes "Line1Line2",
            ' with no space left between the words.
            Dim result As String = rgx.Replace(input, "")
            ' The cleaned text replaces the field itself, so both XML loads below, and any later
            ' reader of responseFromTallyServer, see the stripped version.
            responseFromTallyServer = result
        Catch ex As Exception

        End Try

        'Remove unicode char #005 only for text
        Try
            ' XML 1.0 forbids the control character U+0005 in a document, so XmlDocument.Load
            ' would reject text containing it. Replacing it with a space rather than deleting it
            ' keeps the words on either side apart. If the regex step failed, this runs on the
            ' unchanged text.
            responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), Space(1))
        Catch ex As Exception
        End Try

        '==> All
        If Rb_Ext_All1.Checked = True Then
            ' The document is parsed once for the whole All branch. An exception that escapes the
            ' per-voucher code lands in the Catch at the end of this branch and stops the
            ' remaining vouchers.
            Try
                ' A new XmlDocument per call keeps nodes from an earlier response out of this
                ' parse.
                Dim docXML6 As New XmlDocument()
                ' This inner Try separates a parse failure of the text, which triggers the file
                ' fallback, from later errors, which go to the branch's own Catch.
                Try
                    ' StringReader hands the cleaned string straight to the parser, so no file is
                    ' read when the text is well-formed.
                    docXML6.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' If the cleaned text does not parse, it is passed to GetNewXMLFile and the
                    ' document is loaded from the fixed file under pfFolderPath instead. A second
                    ' failure ends the All branch with no rows added.
                    GetNewXMLFile(responseFromTallyServer)
                    ' The path joins pfFolderPath with a fixed subfolder and file name, and the
                    ' load reads whatever that file holds once GetNewXMLFile has returned.
                    docXML6.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try

                Dim TallyFullRptNodes6 As XmlNodeList = Nothing
                ' This is an absolute path: only VOUCHER elements under
                ' ENVELOPE/BODY/DATA/COLLECTION are read. A response rooted differently yields an
                ' empty list and no rows.
                TallyFullRptNodes6 = docXML6.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' Each voucher is handled on its own; the state it depends on is reset at the top
                ' of the loop.
                For Each TallyFullRptNode6 As XmlNode In TallyFullRptNodes6
                    '=> To Remove Added Rows Inside Sub NO NEED
                    AddedRowCnt = 0
                    ' These three strings and AddedRowCnt must start empty for every voucher,
                    ' because the check at label 3 judges the current voucher alone.
                    AddedBillwise_Name = ""
                    AddedBillwise_Type = ""
                    AddedBillwise_Amount = ""
                    ' These start as empty strings, so the type, number and party cells get ""
                    ' rather than Nothing when their reads fail.
                    Dim GetDate6 As String = ""
                    Dim GetVchType6 As String = ""
                    Dim GetVchNo6 As String = ""
                    Dim GetPartyName6 As String = ""
                    ' This stays Nothing when NARRATION is missing, so the narration cell then
                    ' holds Nothing rather than "".
                    Dim GetNarration6 As String = Nothing
                    ' ReqDate6 stays Nothing when DATE is missing. Convert.ToDateTime of Nothing
                    ' then gives DateTime.MinValue, whose ToOADate is 0, so a due date equals the
                    ' bare day count: "30 Days" gives 30.
                    Dim ReqDate6 As String = Nothing
                    ' These five are set to "" at the top of every allocation before they are
                    ' used, so their Nothing start values never reach the grid or the
                    ' accumulators.
                    Dim BillWiseName6 As String = Nothing
                    Dim BillWiseType6 As String = Nothing
                    Dim BillWiseAmount6 As String = Nothing
                    Dim BillWiseCredDays6 As String = Nothing
                    Dim Billdate22 As String = Nothing
                    ' The default keeps the number unprefixed when ISOPTIONAL is absent or when an
                    ' earlier read in the same Try fails.
                    Dim is_Optional As String = "NO"

                    ' These reads share one Try. A missing DATE, VOUCHERTYPENAME, VOUCHERNUMBER or
                    ' ISOPTIONAL makes SelectSingleNode return Nothing and InnerText throw, so
                    ' every later read in the block keeps its default.
                    Try
                        ' DATE is read first, so a voucher missing it also keeps an empty type and
                        ' can never be caught by the Attendance test below.
                        GetDate6 = TallyFullRptNode6.SelectSingleNode("DATE").InnerText
                        GetVchType6 = TallyFullRptNode6.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        ' The GoTo inside this Try leaves both Try blocks for a label that is
                        ' still inside this loop body, so processing resumes with the next
                        ' voucher.
                        Try
                            ' The match is case-sensitive. GoTo 3 leaves the Try and jumps
                            ' straight to the cleanup, where AddedRowCnt is still 0, so Attendance
                            ' vouchers add no rows.
                            If GetVchType6 = "Attendance" Then
                                GoTo 3
                            End If
                        Catch ex As Exception
                        End Try
                        ' VOUCHERNUMBER is read before ISOPTIONAL, so a missing ISOPTIONAL still
                        ' leaves the number set, only without the prefix.
                        GetVchNo6 = TallyFullRptNode6.SelectSingleNode("VOUCHERNUMBER").InnerText
                        is_Optional = TallyFullRptNode6.SelectSingleNode("ISOPTIONAL").InnerText

                        ' The comparison ignores case, so "Yes", "YES" and "yes" all mark the
                        ' voucher optional.
                        If LCase(is_Optional) = LCase("Yes") Then
                            ' With the prefix, column 3 holds text such as "(Optional) 12" rather
                            ' than a bare number.
                            GetVchNo6 = "(Optional) " + GetVchNo6
                        End If
                    Catch ex As Exception

                    End Try
                    ' Party has its own Try, so it is filled even when the DATE block above failed
                    ' partway.
                    Try
                        ' Without PARTYNAME the party cell gets "".
                        GetPartyName6 = TallyFullRptNode6.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' InnerText joins the text of all descendants, so any markup nested inside
                        ' NARRATION is flattened into one string.
                        GetNarration6 = TallyFullRptNode6.SelectSingleNode("NARRATION").InnerText
                        ' Only the literal entity text is removed; line-break characters present
                        ' as such in the narration are kept.
                        GetNarration6 = GetNarration6.Replace("&#13;&#10;", "")
                    Catch ex As Exception
                    End Try

                    ' A DATE shorter than eight characters makes Substring throw here and again
                    ' inside the Catch. That second exception is not handled within the loop and
                    ' ends the whole All branch, so no later voucher is listed.
                    Try
                        ' DATE is read as eight characters: year in positions 0 to 3, month in 4
                        ' and 5, day in 6 and 7. For Nothing or empty text the block is skipped,
                        ' so ReqDate6 stays Nothing.
                        If GetDate6 IsNot Nothing AndAlso GetDate6 <> "" Then
                            ' The Date returned by CDate is turned back into text in ReqDate6 and
                            ' then overwritten on the next statement, so none of its value
                            ' survives.
                            ReqDate6 = CDate(GetDate6.Substring(6, 2) & "/" & GetDate6.Substring(4, 2) & "/" & GetDate6.Substring(0, 4))
                            ' ReqDate6 always ends as the day, getMonthName's text for the month,
                            ' and the year, separated by spaces. The due-date code parses this
                            ' text back with Convert.ToDateTime, so changing the format here
                            ' changes what that parse must accept.
                            ReqDate6 = GetDate6.Substring(6, 2) & " " & getMonthName(GetDate6.Substring(4, 2)) & " " & GetDate6.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' CDate reads the dd/MM/yyyy text with the current culture and can throw.
                        ' Building the same text here keeps a display date either way.
                        ReqDate6 = GetDate6.Substring(6, 2) & " " & getMonthName(GetDate6.Substring(4, 2)) & " " & GetDate6.Substring(0, 4)
                    End Try

                    'Update DGV_DisplayMonthWise
                    '================================================================
                    Try
                        ' Setting ColumnCount adds plain text columns when there are fewer than 70
                        ' and removes trailing ones when there are more. The Try hides the
                        ' exception DataGridView raises for a data-bound grid.
                        DGV_DisplayMonthWise.Refresh()
                        ' The grid is forced to 70 columns before each new row. Every cell index
                        ' written below must stay within 0 to 69, and the cleanup at label 3
                        ' clears exactly that range.
                        DGV_DisplayMonthWise.ColumnCount = 70

                    Catch ex As Exception

                    End Try

                    ' The header row carries the date, type, number, party and narration. The
                    ' first entry found below fills its ledger and amount cells instead of adding
                    ' a row. A voucher with no entries in any list keeps only these cells.
                    DGV_DisplayMonthWise.Rows.Add()
                    ' Every Rows.Add in this method is paired with an increment of AddedRowCnt,
                    ' and the single RemoveAt in the payroll code with a decrement. The cleanup
                    ' counts back that many rows from the end, so a miscount would leave rows of
                    ' this voucher unblanked or blank rows of the previous one.
                    AddedRowCnt = AddedRowCnt + 1
                    ' Every write for this voucher addresses the last row through RowCount - 1
                    ' instead of keeping the index that Rows.Add returns, so the row just added
                    ' must stay last.
                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate6
                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType6
                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo6
                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName6
                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = GetNarration6

                    'Fetch Ledger Name & Amount
                    '=========================================
                    Dim LedgerEntryNode16 As XmlNodeList = TallyFullRptNode6.SelectNodes("LEDGERENTRIES.LIST")
                    ' LedCount6 is shared by the LEDGERENTRIES, ALLLEDGERENTRIES and inventory
                    ' allocation loops and is never reset between them. Only the very first entry
                    ' found in any of the three lists writes onto the header row, and every other
                    ' entry gets a row of its own.
                    Dim LedCount6 As Integer = 0
                    ' Entries are taken in document order, so the ledger shown on the header row
                    ' is whichever LEDGERENTRIES.LIST comes first in the voucher.
                    For Each LedgerEntryNode26 As XmlNode In LedgerEntryNode16
                        ' Only the first entry writes onto the header row; later entries take the
                        ' Else branch and add their own row.
                        If LedCount6 = 0 Then
                            ' The two strings start empty, so a failed read yields "" rather than
                            ' Nothing and the Contains calls below cannot throw on them.
                            Dim GetLedName As String = ""
                            Dim GetAmount As String = ""
                            Try
                                GetLedName = LedgerEntryNode26.SelectSingleNode("LEDGERNAME").InnerText
                                GetAmount = LedgerEntryNode26.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            ' LEDGERNAME and AMOUNT share one Try, so a missing LEDGERNAME also
                            ' leaves the amount unread. The row then gets an empty ledger and ""
                            ' in column 5.
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                            ' Amount text with a minus sign anywhere goes to column 4 with the
                            ' sign removed; all other text goes to column 5, so each row holds its
                            ' amount in one of the two. With "=", only the piece between the first
                            ' "=" and any second one is kept, and "-₹ " is removed: "100 = -₹ 800"
                            ' gives " 800", with its leading space kept.
                            If GetAmount.Contains("-") Then
                                If GetAmount.Contains("=") Then
                                    ' Contains("=") above guarantees Split returns at least two
                                    ' pieces, so amtarr(1) is always in range.
                                    Dim amtarr As String() = GetAmount.Split("=")
                                    ' Only the exact three-character text "-₹ " is removed, so a
                                    ' form without the space, such as " -₹800", keeps its sign and
                                    ' rupee mark in column 4.
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                Else
                                    ' Every minus is removed, so "-1500.75" gives "1500.75" in
                                    ' column 4.
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                End If
                            Else
                                ' The positive case strips " ₹ " together with its leading space:
                                ' "100 = ₹ 800" splits to " ₹ 800" and becomes "800". Text without
                                ' "=" is written as read.
                                If GetAmount.Contains("=") Then
                                    Dim amtarr As String() = GetAmount.Split("=")
                                    ' Without a space before the rupee sign, as in "100 =₹ 800", "
                                    ' ₹ " is not found and "₹ 800" is written unchanged.
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                End If
                            End If

                            'Fetch Bill Wise1 Name & Amount
                            '=========================================
                            If Chk_BillWise2.Checked = True Then
                                ' Bill columns are written only when Chk_BillWise2 is checked and
                                ' one of the two layout options is chosen. Otherwise nothing is
                                ' appended to the accumulators, and the voucher's rows are blanked
                                ' at label 3.
                                If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                    ' Allocations are read from this ledger entry only, in
                                    ' document order.
                                    Dim BillWiseNameNodeItr2 As XmlNodeList = LedgerEntryNode26.SelectNodes("BILLALLOCATIONS.LIST")
                                    ' In row-wise layout this counter is the column offset of the
                                    ' current allocation's group: 0, 6, 12 and so on.
                                    Dim BillWiseNameNodeItrCnt As Integer = 0
                                    ' An entry without BILLALLOCATIONS.LIST skips this loop,
                                    ' writes no bill columns and adds nothing to the three
                                    ' accumulators.
                                    For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                        ' These are cleared per allocation so a child missing here
                                        ' does not inherit the previous allocation's value.
                                        BillWiseName6 = ""
                                        BillWiseType6 = ""
                                        BillWiseAmount6 = ""
                                        BillWiseCredDays6 = ""
                                        Billdate22 = ""
                                        '=> Fetch Name & Amount
                                        '===================================================
                                        Try
                                            ' Each field has its own Try, so one missing child
                                            ' leaves only that field empty.
                                            Try
                                                BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' The period text is kept as read until the
                                                ' credit-day cells below, which strip it and derive
                                                ' the due date from it.
                                                BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                            Catch ex As Exception
                                            End Try

                                            '=> Insert Data into DataGridView
                                            '=======================================================
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName6
                                            ' Name and type always go to the first two columns of
                                            ' the group, whatever the sign of the amount.
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType6

                                            ' This uses the same sign rule as ledger amounts: a
                                            ' minus-signed allocation amount goes to the group's
                                            ' third column and any other to its fourth, so one of
                                            ' the two stays empty.
                                            If BillWiseAmount6.Contains("-") Then
                                                If BillWiseAmount6.Contains("=") Then
                                                    Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                    ' For the second allocation, at offset 6, a
                                                    ' minus-signed amount lands in column 16.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6.Replace("-", "")
                                                End If
                                            Else
                                                ' Split cuts at every "=", but only the second piece
                                                ' is used: "1 = ₹ 2 = 3" gives " ₹ 2 ", which
                                                ' becomes "2 " after the Replace.
                                                If BillWiseAmount6.Contains("=") Then
                                                    Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                    ' For the first allocation, at offset 0, a positive
                                                    ' amount lands in column 11; for the third, at
                                                    ' offset 12, it lands in column 23.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                Else
                                                    ' A positive amount without "=" is written exactly
                                                    ' as read.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6
                                                End If
                                            End If

                                            ' This Try guards only the credit-day write, so a
                                            ' failure here does not stop the due-date step that
                                            ' follows.
                                            Try
                                                ' Only the exact suffix " Days" is removed, leading
                                                ' space and capital D included: "30 Days" becomes
                                                ' "30", while "1 Day" stays as it is. A missing
                                                ' period leaves "".
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6.Replace(" Days", "")
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' A period containing a minus sign is not read as a
                                                ' day count. Column 12 is cleared and the raw text
                                                ' moves to column 13 unchanged.
                                                If BillWiseCredDays6.Contains("-") Then
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6
                                                Else
                                                    ' The due date starts from the voucher date, not
                                                    ' from the allocation's own DATE. ReqDate6 is parsed
                                                    ' back from its day, month-name and year text using
                                                    ' the current culture.
                                                    Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                    ' ToOADate of a date with no time part is a whole
                                                    ' number, so holding it in an Integer loses nothing.
                                                    Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                    ' CInt throws on "" (no BILLCREDITPERIOD) or on text
                                                    ' it cannot convert. The Catch then leaves column 13
                                                    ' empty, while column 12 keeps the stripped text
                                                    ' written above.
                                                    Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                    ' The due date is stored as an OLE Automation day
                                                    ' serial, not as date text: serial 45000 with "30
                                                    ' Days" gives 45030.
                                                    Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                    ' The due-date cell receives an Integer, while the
                                                    ' cells around it hold strings.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Catch ex As Exception
                                        End Try
                                        ' Row-wise layout gives each allocation a six-column group
                                        ' starting at column 8: name, type, minus-signed amount,
                                        ' other amount, credit days and due date. With 70 columns,
                                        ' the tenth allocation (offset 54) ends at column 67. The
                                        ' eleventh (offset 60) puts name and type into 68 and 69,
                                        ' but its amount cell would be column 70, which throws.
                                        ' The Try around the group swallows that error, and the
                                        ' same happens for every later allocation, so their values
                                        ' never appear.
                                        BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                        ' Within this method these strings are only compared with
                                        ' "" at label 3. Any allocation with a non-empty name,
                                        ' type or amount keeps the voucher's rows.
                                        AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                        AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                        AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                    Next
                                ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                    ' This reads the same allocation list as the row-wise case,
                                    ' laid out down the grid instead of across it.
                                    Dim BillWiseNameNodeItr2 As XmlNodeList = LedgerEntryNode26.SelectNodes("BILLALLOCATIONS.LIST")
                                    Dim BillWiseNameNodeItrCnt As Integer = 0
                                    ' Later allocations add rows directly below, so the next
                                    ' ledger entry's row comes after all of them and each entry's
                                    ' allocations stay grouped beneath it.
                                    For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                        ' These are cleared per allocation for the same reason as
                                        ' in the row-wise loop.
                                        BillWiseName6 = ""
                                        BillWiseType6 = ""
                                        BillWiseAmount6 = ""
                                        BillWiseCredDays6 = ""
                                        Billdate22 = ""
                                        '=> Fetch Name & Amount
                                        '===================================================
                                        Try
                                            Try
                                                BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                            Catch ex As Exception
                                            End Try

                                            ' In column-wise layout the first allocation shares
                                            ' the ledger entry's row. Each later allocation gets a
                                            ' new row that carries only columns 8 to 13.
                                            ' AddedRowCnt counts that row so the cleanup at label
                                            ' 3 can reach it.
                                            If BillWiseNameNodeItrCnt = 0 Then
                                            Else
                                                DGV_DisplayMonthWise.Rows.Add()
                                                AddedRowCnt = AddedRowCnt + 1
                                            End If
                                            '=> Insert Data into DataGridView
                                            '=======================================================
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName6
                                            ' Every allocation row uses fixed columns 8 and 9 for
                                            ' name and type.
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType6

                                            ' The sign rule is as above, writing into fixed
                                            ' columns 10 and 11.
                                            If BillWiseAmount6.Contains("-") Then
                                                ' In this layout the amount always goes to column 10
                                                ' or 11, so each allocation row holds at most one
                                                ' amount in those two columns.
                                                If BillWiseAmount6.Contains("=") Then
                                                    Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount6.Replace("-", "")
                                                End If
                                            Else
                                                If BillWiseAmount6.Contains("=") Then
                                                    Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount6
                                                End If
                                            End If

                                            Try
                                                ' " Days" is stripped as in the row-wise case; the
                                                ' value is overwritten below when the period
                                                ' contains a minus sign.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays6.Replace(" Days", "")
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' For a minus-signed period, the raw text goes to
                                                ' column 13 and column 12 is cleared.
                                                If BillWiseCredDays6.Contains("-") Then
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays6
                                                Else
                                                    ' The due date is an OA day serial built from the
                                                    ' voucher date: 44900 plus "45 Days" gives 44945.
                                                    Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                    Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                    Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                    Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Catch ex As Exception
                                        End Try
                                        ' In column-wise layout the counter only separates the
                                        ' first allocation from the rest; the columns stay fixed
                                        ' at 8 to 13.
                                        BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                        ' This is appended only so label 3 can decide whether the
                                        ' voucher's rows stay.
                                        AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                        AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                        AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                    Next
                                End If
                            End If
                        Else

                            '=> Update DataGridView
                            '======================================================
                            Try
                                DGV_DisplayMonthWise.Refresh()
                                ' This makes sure 70 columns exist before the row is written, so
                                ' indexes up to 69 are valid.
                                DGV_DisplayMonthWise.ColumnCount = 70

                            Catch ex As Exception

                            End Try

                            ' Each later ledger entry gets its own row, counted in AddedRowCnt so
                            ' the cleanup can reach it.
                            DGV_DisplayMonthWise.Rows.Add()
                            ' From here, RowCount - 1 refers to this entry's row, so the
                            ' allocation loops below write onto it and not onto the header row.
                            AddedRowCnt = AddedRowCnt + 1
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate6
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType6
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo6
                            ' The row repeats the voucher's date, type, number and party;
                            ' narration appears only on the header row.
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName6

                            ' As on the header row, the two reads share one Try, so a missing
                            ' LEDGERNAME also leaves the amount empty.
                            Dim GetLedName As String = ""
                            Dim GetAmount As String = ""
                            Try
                                GetLedName = LedgerEntryNode26.SelectSingleNode("LEDGERNAME").InnerText
                                GetAmount = LedgerEntryNode26.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                            ' Minus-signed amounts go to column 4 without the sign and others to
                            ' column 5; text with "=" keeps only the piece after the first "=".
                            If GetAmount.Contains("-") Then
                                If GetAmount.Contains("=") Then
                                    Dim amtarr As String() = GetAmount.Split("=")
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                Else
                                    ' Only minus signs are removed, so "-2,000.00" gives
                                    ' "2,000.00" and grouping separators are kept as they came.
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                End If
                            Else
                                If GetAmount.Contains("=") Then
                                    Dim amtarr As String() = GetAmount.Split("=")
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                Else
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                End If
                            End If

                            'Fetch Bill Wise1 Name & Amount
                            '=========================================
                            If Chk_BillWise2.Checked = True Then
                                ' Row-wise allocations of this entry start again at column 8 on
                                ' the entry's own row.
                                If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                    ' The path is relative to LedgerEntryNode26, so only this
                                    ' later entry's own allocations are read, not the first
                                    ' entry's.
                                    Dim BillWiseNameNodeItr2 As XmlNodeList = LedgerEntryNode26.SelectNodes("BILLALLOCATIONS.LIST")
                                    Dim BillWiseNameNodeItrCnt As Integer = 0
                                    For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                        ' The fields are reset per allocation, as for the first
                                        ' entry.
                                        BillWiseName6 = ""
                                        BillWiseType6 = ""
                                        BillWiseAmount6 = ""
                                        BillWiseCredDays6 = ""
                                        Billdate22 = ""
                                        '=> Fetch Name & Amount
                                        '===================================================
                                        Try
                                            Try
                                                BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                            Catch ex As Exception
                                            End Try

                                            '=> Insert Data into DataGridView
                                            '=======================================================
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName6
                                            ' The group position comes from the counter: the third
                                            ' allocation starts at column 20.
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType6

                                            ' The amount column inside the group depends on the
                                            ' sign, as on the header row.
                                            If BillWiseAmount6.Contains("-") Then
                                                If BillWiseAmount6.Contains("=") Then
                                                    Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                    ' Offsets restart for each entry, so this entry's
                                                    ' first allocation also begins at column 8, in the
                                                    ' same columns as the header row's first group.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6.Replace("-", "")
                                                End If
                                            Else
                                                If BillWiseAmount6.Contains("=") Then
                                                    Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6
                                                End If
                                            End If

                                            Try
                                                ' The credit period, with " Days" stripped, goes
                                                ' into the group's fifth column.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6.Replace(" Days", "")
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' A minus-signed period replaces the day count with
                                                ' the raw text in the group's sixth column.
                                                If BillWiseCredDays6.Contains("-") Then
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6
                                                Else
                                                    ' The voucher date is parsed back to compute the due
                                                    ' date; if the parse fails, the due-date cell stays
                                                    ' empty.
                                                    Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                    Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                    Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                    Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Catch ex As Exception
                                        End Try
                                        ' The offset advances by six columns per allocation;
                                        ' beyond the tenth, the cells run past column 69 and the
                                        ' writes are swallowed.
                                        BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                        AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                        AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                        AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                    Next
                                ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                    ' In column-wise layout for a later entry, its first
                                    ' allocation shares the entry's row.
                                    Dim BillWiseNameNodeItr2 As XmlNodeList = LedgerEntryNode26.SelectNodes("BILLALLOCATIONS.LIST")
                                    Dim BillWiseNameNodeItrCnt As Integer = 0
                                    For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                        BillWiseName6 = ""
                                        BillWiseType6 = ""
                                        BillWiseAmount6 = ""
                                        BillWiseCredDays6 = ""
                                        Billdate22 = ""
                                        '=> Fetch Name & Amount
                                        '===================================================
                                        Try
                                            Try
                                                BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                            Catch ex As Exception
                                            End Try

                                            ' Each later allocation of this entry adds a row
                                            ' below.
                                            If BillWiseNameNodeItrCnt = 0 Then
                                            Else
                                                ' This row is counted so label 3 can blank it.
                                                DGV_DisplayMonthWise.Rows.Add()
                                                ' Rows added here belong to this later entry and
                                                ' come after its own row, before the next entry's
                                                ' row.
                                                AddedRowCnt = AddedRowCnt + 1
                                            End If
                                            '=> Insert Data into DataGridView
                                            '=======================================================
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName6
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType6

                                            If BillWiseAmount6.Contains("-") Then
                                                If BillWiseAmount6.Contains("=") Then
                                                    Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount6.Replace("-", "")
                                                End If
                                            Else
                                                If BillWiseAmount6.Contains("=") Then
                                                    Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount6
                                                End If
                                            End If

                                            Try
                                                ' Credit days go into fixed column 12 with the
                                                ' suffix stripped.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays6.Replace(" Days", "")
                                            Catch ex As Exception
                                            End Try
                                            Try
                                                ' The raw period goes to column 13 when it holds a
                                                ' minus sign.
                                                If BillWiseCredDays6.Contains("-") Then
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays6
                                                Else
                                                    ' The due date serial is the voucher date serial
                                                    ' plus the days: 45100 + 7 = 45107.
                                                    Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                    Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                    Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                    Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Catch ex As Exception
                                        End Try
                                        ' The counter only distinguishes the first allocation from
                                        ' later ones.
                                        BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                        AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                        AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                        AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                    Next
                                End If
                            End If
                        End If
                        ' This is incremented for every entry, including one whose fields failed
                        ' to read, so a failed first entry still pushes later entries onto new
                        ' rows.
                        LedCount6 = LedCount6 + 1
                    Next
                    'Fetch Ledger Name & Amount
                    '=========================================
                    Try
                        ' A failure escaping this block stops only the remaining ALLLEDGERENTRIES
                        ' entries of this voucher; the inventory block below still runs.
                        Dim LEd222 As XmlNodeList = TallyFullRptNode6.SelectNodes("ALLLEDGERENTRIES.LIST")
                        ' ALLLEDGERENTRIES rows follow the LEDGERENTRIES rows of the same voucher.
                        For Each allLed As XmlNode In LEd222
                            ' This is true only when LEDGERENTRIES was empty, in which case the
                            ' first ALLLEDGERENTRIES entry fills the header row.
                            If LedCount6 = 0 Then
                                ' Declared inside the If, these start empty for each entry, so
                                ' values from an earlier entry never carry over.
                                Dim GetLedName As String = ""
                                Dim GetAmount As String = ""
                                Try
                                    GetLedName = allLed.SelectSingleNode("LEDGERNAME").InnerText
                                    GetAmount = allLed.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' The ledger is written onto the header row, which already holds
                                ' date, type, number, party and narration.
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                ' Sign and "=" are handled the same way as for LEDGERENTRIES
                                ' amounts.
                                If GetAmount.Contains("-") Then
                                    If GetAmount.Contains("=") Then
                                        Dim amtarr As String() = GetAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                    End If
                                Else
                                    If GetAmount.Contains("=") Then
                                        Dim amtarr As String() = GetAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                    End If
                                End If

                                'Fetch Bill Wise1 Name & Amount
                                '=========================================
                                If Chk_BillWise2.Checked = True Then
                                    ' These are the bill allocations nested under this entry, laid
                                    ' out across the row.
                                    If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                        ' The path is relative to allLed, so only bill allocations
                                        ' nested in this all-ledger entry are read.
                                        Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                        Dim BillWiseNameNodeItrCnt As Integer = 0
                                        For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                            ' The fields are cleared per allocation so missing
                                            ' children stay empty.
                                            BillWiseName6 = ""
                                            BillWiseType6 = ""
                                            BillWiseAmount6 = ""
                                            BillWiseCredDays6 = ""
                                            Billdate22 = ""
                                            '=> Fetch Name & Amount
                                            '===================================================
                                            Try
                                                Try
                                                    BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                Catch ex As Exception
                                                End Try

                                                '=> Insert Data into DataGridView
                                                '=======================================================
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName6
                                                ' The group columns are 8 plus the offset for the
                                                ' name and 9 plus the offset for the type.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType6

                                                ' Minus-signed amounts go to the group's third
                                                ' column and others to its fourth.
                                                If BillWiseAmount6.Contains("-") Then
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6.Replace("-", "")
                                                    End If
                                                Else
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6
                                                    End If
                                                End If

                                                Try
                                                    ' The suffix " Days" is removed, so "10 Days"
                                                    ' becomes "10".
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6.Replace(" Days", "")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' A minus sign in the period means no day count is
                                                    ' derived.
                                                    If BillWiseCredDays6.Contains("-") Then
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6
                                                    Else
                                                        ' The due date is the voucher date plus the credit
                                                        ' days, as a whole OA serial.
                                                        Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                        Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                        Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                        Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Catch ex As Exception
                                            End Try
                                            ' The offset advances by a full group even when this
                                            ' allocation's writes failed.
                                            BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                            AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                            AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                            AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                        Next
                                    ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                        ' This is the column-wise layout for an ALLLEDGERENTRIES
                                        ' entry.
                                        Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                        Dim BillWiseNameNodeItrCnt As Integer = 0
                                        For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                            BillWiseName6 = ""
                                            BillWiseType6 = ""
                                            BillWiseAmount6 = ""
                                            BillWiseCredDays6 = ""
                                            Billdate22 = ""
                                            '=> Fetch Name & Amount
                                            '===================================================
                                            Try
                                                Try
                                                    BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                Catch ex As Exception
                                                End Try

                                                ' The first allocation reuses the current row; later
                                                ' ones add rows.
                                                If BillWiseNameNodeItrCnt = 0 Then
                                                Else
                                                    ' The extra rows follow the header row directly,
                                                    ' because no LEDGERENTRIES rows were added for this
                                                    ' voucher.
                                                    DGV_DisplayMonthWise.Rows.Add()
                                                    AddedRowCnt = AddedRowCnt + 1
                                                End If
                                                '=> Insert Data into DataGridView
                                                '=======================================================
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName6
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType6

                                                If BillWiseAmount6.Contains("-") Then
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount6.Replace("-", "")
                                                    End If
                                                Else
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount6
                                                    End If
                                                End If

                                                Try
                                                    ' Credit days go into column 12 with the suffix
                                                    ' stripped.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays6.Replace(" Days", "")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' The raw period goes to column 13 when it contains
                                                    ' a minus sign.
                                                    If BillWiseCredDays6.Contains("-") Then
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays6
                                                    Else
                                                        ' Parsing ReqDate6 follows the current culture; a
                                                        ' failure leaves column 13 empty.
                                                        Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                        Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                        Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                        Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Catch ex As Exception
                                            End Try
                                            ' The counter only separates the first allocation from
                                            ' the rest.
                                            BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                            AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                            AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                            AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                        Next
                                    End If
                                End If
                            Else

                                '=> Update DataGridView
                                '======================================================
                                Try
                                    DGV_DisplayMonthWise.Refresh()
                                    ' The 70-column width is enforced before the new row is added.
                                    DGV_DisplayMonthWise.ColumnCount = 70

                                Catch ex As Exception

                                End Try

                                ' Each later ALLLEDGERENTRIES entry gets its own row, counted for
                                ' the cleanup.
                                DGV_DisplayMonthWise.Rows.Add()
                                ' This row follows any LEDGERENTRIES rows and any allocation rows
                                ' that were added for them.
                                AddedRowCnt = AddedRowCnt + 1
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate6
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType6
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo6
                                ' Narration is not repeated on this row.
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName6

                                Dim GetLedName As String = ""
                                Dim GetAmount As String = ""
                                Try
                                    GetLedName = allLed.SelectSingleNode("LEDGERNAME").InnerText
                                    GetAmount = allLed.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' An entry with no LEDGERNAME gets an empty ledger cell and an
                                ' empty amount.
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                ' Sign and "=" are handled as on the header row.
                                If GetAmount.Contains("-") Then
                                    If GetAmount.Contains("=") Then
                                        Dim amtarr As String() = GetAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                    End If
                                Else
                                    If GetAmount.Contains("=") Then
                                        Dim amtarr As String() = GetAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                    End If
                                End If

                                'Fetch Bill Wise1 Name & Amount
                                '=========================================
                                If Chk_BillWise2.Checked = True Then
                                    ' In row-wise layout, this entry's allocations start at column
                                    ' 8 of its own row.
                                    If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                        Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                        Dim BillWiseNameNodeItrCnt As Integer = 0
                                        For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                            BillWiseName6 = ""
                                            BillWiseType6 = ""
                                            BillWiseAmount6 = ""
                                            BillWiseCredDays6 = ""
                                            Billdate22 = ""
                                            '=> Fetch Name & Amount
                                            '===================================================
                                            Try
                                                Try
                                                    BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                Catch ex As Exception
                                                End Try

                                                '=> Insert Data into DataGridView
                                                '=======================================================
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName6
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType6

                                                ' The amount column within the group is chosen by
                                                ' the minus sign.
                                                If BillWiseAmount6.Contains("-") Then
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6.Replace("-", "")
                                                    End If
                                                Else
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6
                                                    End If
                                                End If

                                                Try
                                                    ' The period, with " Days" stripped, goes into the
                                                    ' group's fifth column.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6.Replace(" Days", "")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' A minus-signed period is kept as raw text in the
                                                    ' group's sixth column.
                                                    If BillWiseCredDays6.Contains("-") Then
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6
                                                    Else
                                                        ' The due date is the voucher date serial plus the
                                                        ' days: 45000 + 60 = 45060.
                                                        Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                        Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                        Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                        Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Catch ex As Exception
                                            End Try
                                            ' The next group starts six columns to the right.
                                            BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                            AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                            AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                            AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                        Next
                                    ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                        ' This is the column-wise layout for a later
                                        ' ALLLEDGERENTRIES entry.
                                        Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                        Dim BillWiseNameNodeItrCnt As Integer = 0
                                        For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                            BillWiseName6 = ""
                                            BillWiseType6 = ""
                                            BillWiseAmount6 = ""
                                            BillWiseCredDays6 = ""
                                            Billdate22 = ""
                                            '=> Fetch Name & Amount
                                            '===================================================
                                            Try
                                                Try
                                                    BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                Catch ex As Exception
                                                End Try

                                                ' The first allocation shares the entry's row.
                                                If BillWiseNameNodeItrCnt = 0 Then
                                                Else
                                                    ' Allocation rows for this all-ledger entry come
                                                    ' right after the entry's own row.
                                                    DGV_DisplayMonthWise.Rows.Add()
                                                    AddedRowCnt = AddedRowCnt + 1
                                                End If
                                                '=> Insert Data into DataGridView
                                                '=======================================================
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName6
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType6

                                                If BillWiseAmount6.Contains("-") Then
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount6.Replace("-", "")
                                                    End If
                                                Else
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount6
                                                    End If
                                                End If

                                                Try
                                                    ' Credit days go into fixed column 12.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays6.Replace(" Days", "")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' The raw period goes to column 13 when it contains
                                                    ' a minus sign.
                                                    If BillWiseCredDays6.Contains("-") Then
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays6
                                                    Else
                                                        ' The due date comes from the voucher date through a
                                                        ' culture-dependent parse.
                                                        Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                        Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                        Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                        Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Catch ex As Exception
                                            End Try
                                            ' The counter marks only the first allocation.
                                            BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                            AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                            AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                            AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                        Next
                                    End If
                                End If
                            End If
                            ' From here the count includes the ALLLEDGERENTRIES entries, so the
                            ' inventory allocations below reuse the header row only when both
                            ' ledger lists were empty.
                            LedCount6 = LedCount6 + 1
                        Next
                    Catch ex As Exception
                    End Try

                    'Fetch Ledger Name & Amount
                    '=========================================
                    Try
                        ' The nested path gathers the accounting allocations of every inventory
                        ' entry of the voucher into one list, in document order.
                        Dim LEd22 As XmlNodeList = TallyFullRptNode6.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        ' A failure here stops only the remaining inventory allocations of this
                        ' voucher; the cleanup at label 3 still runs.
                        For Each allLed As XmlNode In LEd22
                            ' This is true only when both ledger lists were empty.
                            If LedCount6 = 0 Then
                                ' LEDGERNAME and AMOUNT are read from the inventory entry's
                                ' accounting allocation and fill the same columns as a ledger
                                ' entry.
                                Dim GetLedName As String = ""
                                Dim GetAmount As String = ""
                                Try
                                    GetLedName = allLed.SelectSingleNode("LEDGERNAME").InnerText
                                    GetAmount = allLed.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' The first inventory allocation fills the header row's ledger and
                                ' amount cells.
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                ' The sign is handled as for ledger entries.
                                If GetAmount.Contains("-") Then
                                    If GetAmount.Contains("=") Then
                                        Dim amtarr As String() = GetAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                    End If
                                Else
                                    If GetAmount.Contains("=") Then
                                        Dim amtarr As String() = GetAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                    End If
                                End If

                                'Fetch Bill Wise1 Name & Amount
                                '=========================================
                                If Chk_BillWise2.Checked = True Then
                                    ' These are the row-wise allocations under an inventory
                                    ' accounting allocation.
                                    If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                        ' Bill allocations nested under the inventory accounting
                                        ' allocation are laid out in the same six-column groups as
                                        ' those of ledger entries.
                                        Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                        Dim BillWiseNameNodeItrCnt As Integer = 0
                                        For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                            BillWiseName6 = ""
                                            BillWiseType6 = ""
                                            BillWiseAmount6 = ""
                                            BillWiseCredDays6 = ""
                                            Billdate22 = ""
                                            '=> Fetch Name & Amount
                                            '===================================================
                                            Try
                                                Try
                                                    BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                Catch ex As Exception
                                                End Try

                                                '=> Insert Data into DataGridView
                                                '=======================================================
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName6
                                                ' The group columns come from the running offset.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType6

                                                ' The sign decides between the group's third and
                                                ' fourth columns.
                                                If BillWiseAmount6.Contains("-") Then
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6.Replace("-", "")
                                                    End If
                                                Else
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6
                                                    End If
                                                End If

                                                Try
                                                    ' " Days" is stripped into the group's fifth column.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6.Replace(" Days", "")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' A minus sign in the period puts the raw text into
                                                    ' the group's sixth column.
                                                    If BillWiseCredDays6.Contains("-") Then
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6
                                                    Else
                                                        ' The voucher date is parsed with the current
                                                        ' culture to compute the due date.
                                                        Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                        Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                        Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                        Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Catch ex As Exception
                                            End Try
                                            ' Each allocation takes six columns.
                                            BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                            AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                            AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                            AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                        Next
                                    ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                        ' This is the column-wise layout under an inventory
                                        ' allocation.
                                        Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                        Dim BillWiseNameNodeItrCnt As Integer = 0
                                        For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                            ' The fields are cleared per allocation.
                                            BillWiseName6 = ""
                                            BillWiseType6 = ""
                                            BillWiseAmount6 = ""
                                            BillWiseCredDays6 = ""
                                            Billdate22 = ""
                                            '=> Fetch Name & Amount
                                            '===================================================
                                            Try
                                                Try
                                                    BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                Catch ex As Exception
                                                End Try

                                                ' The first allocation reuses the current row.
                                                If BillWiseNameNodeItrCnt = 0 Then
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Add()
                                                    AddedRowCnt = AddedRowCnt + 1
                                                End If
                                                '=> Insert Data into DataGridView
                                                '=======================================================
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName6
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType6

                                                If BillWiseAmount6.Contains("-") Then
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount6.Replace("-", "")
                                                    End If
                                                Else
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount6
                                                    End If
                                                End If

                                                Try
                                                    ' Credit days go into column 12.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays6.Replace(" Days", "")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' The raw period goes to column 13 when it is
                                                    ' minus-signed.
                                                    If BillWiseCredDays6.Contains("-") Then
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays6
                                                    Else
                                                        ' The due date is the voucher date serial plus the
                                                        ' days, left empty if either part fails to convert.
                                                        Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                        Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                        Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                        Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Catch ex As Exception
                                            End Try
                                            ' The counter marks only the first allocation.
                                            BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                            AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                            AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                            AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                        Next
                                    End If
                                End If
                            Else

                                '=> Update DataGridView
                                '======================================================
                                Try
                                    DGV_DisplayMonthWise.Refresh()
                                    ' The grid keeps its 70-column width before the next row.
                                    DGV_DisplayMonthWise.ColumnCount = 70

                                Catch ex As Exception

                                End Try

                                ' Each later inventory allocation gets its own row.
                                DGV_DisplayMonthWise.Rows.Add()
                                ' Inventory rows come after every row added for both ledger lists
                                ' of this voucher and for their allocations.
                                AddedRowCnt = AddedRowCnt + 1
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate6
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType6
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo6
                                ' Party is repeated on this row, but narration is not.
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName6

                                Dim GetLedName As String = ""
                                Dim GetAmount As String = ""
                                Try
                                    GetLedName = allLed.SelectSingleNode("LEDGERNAME").InnerText
                                    GetAmount = allLed.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' A missing LEDGERNAME leaves both ledger and amount empty.
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                If GetAmount.Contains("-") Then
                                    If GetAmount.Contains("=") Then
                                        Dim amtarr As String() = GetAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                    End If
                                Else
                                    If GetAmount.Contains("=") Then
                                        Dim amtarr As String() = GetAmount.Split("=")
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                    End If
                                End If

                                'Fetch Bill Wise1 Name & Amount
                                '=========================================
                                If Chk_BillWise2.Checked = True Then
                                    ' In row-wise layout, allocations start at column 8 of this
                                    ' row.
                                    If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                        Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                        Dim BillWiseNameNodeItrCnt As Integer = 0
                                        For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                            BillWiseName6 = ""
                                            BillWiseType6 = ""
                                            BillWiseAmount6 = ""
                                            BillWiseCredDays6 = ""
                                            Billdate22 = ""
                                            '=> Fetch Name & Amount
                                            '===================================================
                                            Try
                                                Try
                                                    BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                Catch ex As Exception
                                                End Try

                                                '=> Insert Data into DataGridView
                                                '=======================================================
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName6
                                                ' The group columns come from the offset.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType6

                                                If BillWiseAmount6.Contains("-") Then
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6.Replace("-", "")
                                                    End If
                                                Else
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount6
                                                    End If
                                                End If

                                                Try
                                                    ' " Days" is stripped.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6.Replace(" Days", "")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' A minus-signed period is kept as raw text.
                                                    If BillWiseCredDays6.Contains("-") Then
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays6
                                                    Else
                                                        ' The due date is the voucher date plus the days, as
                                                        ' an OA serial.
                                                        Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                        Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                        Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                        Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Catch ex As Exception
                                            End Try
                                            ' The offset moves one six-column group to the right.
                                            BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                            AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                            AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                            AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                        Next
                                    ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                        ' This is the column-wise layout.
                                        Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                        Dim BillWiseNameNodeItrCnt As Integer = 0
                                        For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                            ' The fields are cleared per allocation.
                                            BillWiseName6 = ""
                                            BillWiseType6 = ""
                                            BillWiseAmount6 = ""
                                            BillWiseCredDays6 = ""
                                            Billdate22 = ""
                                            '=> Fetch Name & Amount
                                            '===================================================
                                            Try
                                                Try
                                                    BillWiseName6 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseType6 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseAmount6 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    BillWiseCredDays6 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    Billdate22 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                Catch ex As Exception
                                                End Try

                                                ' The first allocation shares the row.
                                                If BillWiseNameNodeItrCnt = 0 Then
                                                Else
                                                    DGV_DisplayMonthWise.Rows.Add()
                                                    AddedRowCnt = AddedRowCnt + 1
                                                End If
                                                '=> Insert Data into DataGridView
                                                '=======================================================
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName6
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType6

                                                If BillWiseAmount6.Contains("-") Then
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount6.Replace("-", "")
                                                    End If
                                                Else
                                                    If BillWiseAmount6.Contains("=") Then
                                                        Dim amtarr As String() = BillWiseAmount6.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount6
                                                    End If
                                                End If

                                                Try
                                                    ' Credit days go into column 12.
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays6.Replace(" Days", "")
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' The raw period goes to column 13 when it contains
                                                    ' a minus sign.
                                                    If BillWiseCredDays6.Contains("-") Then
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays6
                                                    Else
                                                        ' The due date serial is the voucher date plus the
                                                        ' credit days.
                                                        Dim CrDrDate6 As Date = Convert.ToDateTime(ReqDate6)
                                                        Dim CrDrDate26 As Integer = CrDrDate6.ToOADate
                                                        Dim balddate6 As Integer = CInt(BillWiseCredDays6.Replace(" Days", ""))
                                                        Dim FinDate17 As Integer = CrDrDate26 + balddate6
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            Catch ex As Exception
                                            End Try
                                            ' The counter only flags the first allocation.
                                            BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                            AddedBillwise_Name = AddedBillwise_Name + BillWiseName6
                                            AddedBillwise_Type = AddedBillwise_Type + BillWiseType6
                                            AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount6
                                        Next
                                    End If
                                End If
                            End If
                            ' This is the last use of the count for this voucher; it is declared
                            ' again as 0 for the next one.
                            LedCount6 = LedCount6 + 1
                        Next
                    Catch ex As Exception
                    End Try

                    '=> Remove Added Rows
3:
                    ' When none of this voucher's bill allocations produced a name, type or
                    ' amount, every row the voucher added is emptied in all 70 columns but left in
                    ' the grid. RowCount does not shrink, so blank rows remain where the voucher
                    ' was. Counting back from the last row reaches exactly this voucher's rows
                    ' because they are the last AddedRowCnt rows appended. With Chk_BillWise2 off,
                    ' or with neither layout option checked, nothing is appended to the three
                    ' strings, so every voucher's rows end up empty. After the Attendance jump
                    ' AddedRowCnt is still 0 and the loop body never runs.
                    If AddedBillwise_Name = "" And AddedBillwise_Type = "" And AddedBillwise_Amount = "" Then
                        ' Del_AddedRow runs from 1 to AddedRowCnt, so RowCount - Del_AddedRow
                        ' walks back from the last row to this voucher's header row. With
                        ' AddedRowCnt 3 and RowCount 10, rows 9, 8 and 7 are cleared.
                        For Del_AddedRow As Integer = 1 To AddedRowCnt
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(0).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(1).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(2).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(3).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(4).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(5).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(6).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(7).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(8).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(9).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(10).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(11).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(12).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(13).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(14).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(15).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(16).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(17).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(18).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(19).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(20).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(21).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(22).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(23).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(24).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(25).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(26).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(27).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(28).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(29).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(30).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(31).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(32).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(33).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(34).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(35).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(36).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(37).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(38).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(39).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(40).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(41).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(42).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(43).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(44).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(45).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(46).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(47).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(48).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(49).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(50).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(51).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(52).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(53).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(54).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(55).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(56).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(57).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(58).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(59).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(60).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(61).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(62).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(63).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(64).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(65).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(66).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(67).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(68).Value = ""
                            ' Clearing stops at column 69, the last one that ColumnCount = 70
                            ' provides, so every cell this branch can write is covered.
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(69).Value = ""
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try

            '=========================================================================
            '=========================================================================

            '==> Select - New
        ElseIf Rb_Ext_Select1.Checked = True Then
            ' The Select branch parses the response on its own; a load failure ends it with no
            ' rows.
            Try
                ' Only one of the two branches runs per call, so the response is parsed once in
                ' either case.
                Dim docXML24 As New XmlDocument()
                Try
                    docXML24.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' GetNewXMLFile receives the text after the entity and U+0005 cleanup, not the
                    ' raw response.
                    GetNewXMLFile(responseFromTallyServer)
                    ' This fallback works as in the All branch: the fixed file under pfFolderPath
                    ' is loaded after GetNewXMLFile.
                    docXML24.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try

                Dim TallyFullRptNodes24 As XmlNodeList = Nothing
                ' This uses the same absolute voucher path as the All branch.
                TallyFullRptNodes24 = docXML24.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' Each voucher is judged against the checked types independently.
                For Each TallyFullRptNode24 As XmlNode In TallyFullRptNodes24
                    '=> To Remove Added Rows Inside Sub NO NEED
                    AddedRowCnt = 0
                    ' This is a per-voucher reset, judged at label 4.
                    AddedBillwise_Name = ""
                    AddedBillwise_Type = ""
                    AddedBillwise_Amount = ""
                    ' As in the All branch, the empty-string defaults keep the row cells free of
                    ' Nothing when reads fail.
                    Dim GetDate24 As String = ""
                    Dim GetVchType24 As String = ""
                    Dim GetVchNo24 As String = ""
                    Dim GetPartyName24 As String = ""
                    ' GetNarration24 stays Nothing when NARRATION is missing, so the header row's
                    ' narration cell is left unset.
                    Dim GetNarration24 As String = Nothing
                    ' With no DATE, ReqDate24 stays Nothing, and the due-date code then starts
                    ' from serial 0, so "45 Days" gives 45.
                    Dim ReqDate24 As String = Nothing
                    ' These are set to "" before each allocation is read, so their Nothing start
                    ' values are never used.
                    Dim BillWiseName24 As String = Nothing
                    Dim BillWiseType24 As String = Nothing
                    Dim BillWiseAmount24 As String = Nothing
                    Dim BillWiseCredDays24 As String = Nothing
                    Dim Billdate224 As String = Nothing
                    ' The default keeps the number unprefixed when ISOPTIONAL is missing.
                    Dim is_Optional As String = "NO"

                    ' These reads share one Try; the first missing child leaves the remaining
                    ' fields at their defaults.
                    Try
                        ' A voucher without DATE keeps an empty type, so it matches no non-empty
                        ' checked item and adds no rows.
                        GetDate24 = TallyFullRptNode24.SelectSingleNode("DATE").InnerText
                        GetVchType24 = TallyFullRptNode24.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' This match is case-sensitive, unlike the payroll test below. GoTo 4
                            ' reaches the cleanup with AddedRowCnt 0, so nothing is added.
                            If GetVchType24 = "Attendance" Then
                                ' Label 4 is still inside the voucher loop, so processing resumes
                                ' with the next voucher.
                                GoTo 4
                            End If
                        Catch ex As Exception
                        End Try
                        GetVchNo24 = TallyFullRptNode24.SelectSingleNode("VOUCHERNUMBER").InnerText
                        is_Optional = TallyFullRptNode24.SelectSingleNode("ISOPTIONAL").InnerText

                        ' The flag is compared ignoring case.
                        If LCase(is_Optional) = LCase("Yes") Then
                            GetVchNo24 = "(Optional) " + GetVchNo24
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        GetPartyName24 = TallyFullRptNode24.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        GetNarration24 = TallyFullRptNode24.SelectSingleNode("NARRATION").InnerText
                        ' Only the literal entity text is removed.
                        GetNarration24 = GetNarration24.Replace("&#13;&#10;", "")
                    Catch ex As Exception
                    End Try

                    ' A DATE shorter than eight characters throws here and again inside the Catch.
                    ' The second exception is caught only by the Try around the whole Select
                    ' branch, which ends it for every remaining voucher.
                    Try
                        ' DATE is expected as eight characters: year, month, day.
                        If GetDate24 IsNot Nothing AndAlso GetDate24 <> "" Then
                            ReqDate24 = CDate(GetDate24.Substring(6, 2) & "/" & GetDate24.Substring(4, 2) & "/" & GetDate24.Substring(0, 4))
                            ' The day, month-name and year text is parsed again for due dates.
                            ReqDate24 = GetDate24.Substring(6, 2) & " " & getMonthName(GetDate24.Substring(4, 2)) & " " & GetDate24.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' The same display text is built when CDate throws.
                        ReqDate24 = GetDate24.Substring(6, 2) & " " & getMonthName(GetDate24.Substring(4, 2)) & " " & GetDate24.Substring(0, 4)
                    End Try

                    ' The voucher's rows are added inside this loop, in the pass whose checked
                    ' item matches its type.
                    For vchsel24 As Integer = 0 To Chk_Ext_VchType1.CheckedItems.Count - 1
                        ' A voucher is listed when its type equals a checked item, ignoring case,
                        ' and SelectedVoucher2 also contains that item. Payroll is excluded here
                        ' and handled by the ElseIf. A type that matches no checked item adds no
                        ' rows.
                        If SelectedVoucher2.Contains(Chk_Ext_VchType1.CheckedItems(vchsel24).ToString) = True And LCase(GetVchType24) = LCase(Chk_Ext_VchType1.CheckedItems(vchsel24).ToString) And LCase(GetVchType24) <> LCase("payroll") Then


                            '=> Update DataGridView
                            '======================================================
                            Try
                                ' No Exit For follows this branch, so if two checked items both
                                ' pass the test, for example entries equal apart from case, the
                                ' voucher's rows are added once for each of them.
                                DGV_DisplayMonthWise.Refresh()
                                ' The grid is held at 70 columns so indexes up to 69 are valid.
                                DGV_DisplayMonthWise.ColumnCount = 70

                            Catch ex As Exception

                            End Try

                            ' This is the voucher's header row; the first entry found below fills
                            ' its ledger and amount.
                            DGV_DisplayMonthWise.Rows.Add()
                            AddedRowCnt = AddedRowCnt + 1
                            ' ReqDate24 may be Nothing here, which leaves the date cell unset.
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate24
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType24
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo24
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName24
                            ' Narration is written only on this header row.
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = GetNarration24

                            'Fetch Ledger Name & Amount
                            '=========================================
                            Dim LedgerEntryNode124 As XmlNodeList = TallyFullRptNode24.SelectNodes("LEDGERENTRIES.LIST")
                            ' This counts entries across all three lists of this voucher, as in
                            ' the All branch.
                            Dim LedCount24 As Integer = 0
                            ' As in the All branch, the ledger shown on the header row is the
                            ' first LEDGERENTRIES.LIST in document order.
                            For Each LedgerEntryNode224 As XmlNode In LedgerEntryNode124
                                ' Only the first entry writes onto the header row.
                                If LedCount24 = 0 Then
                                    Dim GetLedName As String = ""
                                    Dim GetAmount As String = ""
                                    Try
                                        GetLedName = LedgerEntryNode224.SelectSingleNode("LEDGERNAME").InnerText
                                        GetAmount = LedgerEntryNode224.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    ' The ledger name of the first entry goes onto the header row.
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                    ' Minus-signed amounts go to column 4 and others to column 5;
                                    ' with "=" only the piece after it is kept.
                                    If GetAmount.Contains("-") Then
                                        If GetAmount.Contains("=") Then
                                            Dim amtarr As String() = GetAmount.Split("=")
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                        End If
                                    Else
                                        If GetAmount.Contains("=") Then
                                            Dim amtarr As String() = GetAmount.Split("=")
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                        End If
                                    End If

                                    'Fetch Bill Wise1 Name & Amount
                                    '=========================================
                                    If Chk_BillWise2.Checked = True Then
                                        ' Without Chk_BillWise2 or a layout choice, no bill text
                                        ' is gathered, and label 4 blanks the voucher's rows.
                                        If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                            Dim BillWiseNameNodeItr2 As XmlNodeList = LedgerEntryNode224.SelectNodes("BILLALLOCATIONS.LIST")
                                            Dim BillWiseNameNodeItrCnt As Integer = 0
                                            For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                                ' The fields are cleared per allocation.
                                                BillWiseName24 = ""
                                                BillWiseType24 = ""
                                                BillWiseAmount24 = ""
                                                BillWiseCredDays24 = ""
                                                Billdate224 = ""
                                                '=> Fetch Name & Amount
                                                '===================================================
                                                Try
                                                    Try
                                                        BillWiseName24 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseType24 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseAmount24 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseCredDays24 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        Billdate224 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                    Catch ex As Exception
                                                    End Try

                                                    '=> Insert Data into DataGridView
                                                    '=======================================================
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName24
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType24

                                                    ' The sign decides between the group's third and
                                                    ' fourth columns.
                                                    If BillWiseAmount24.Contains("-") Then
                                                        If BillWiseAmount24.Contains("=") Then
                                                            Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount24.Replace("-", "")
                                                        End If
                                                    Else
                                                        If BillWiseAmount24.Contains("=") Then
                                                            Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount24
                                                        End If
                                                    End If

                                                    Try
                                                        ' " Days" is stripped into the group's fifth column.
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays24.Replace(" Days", "")
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        ' A minus-signed period is kept as raw text in the
                                                        ' sixth column.
                                                        If BillWiseCredDays24.Contains("-") Then
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays24
                                                        Else
                                                            ' The due date starts from ReqDate24, parsed with
                                                            ' the current culture.
                                                            Dim CrDrDate24 As Date = Convert.ToDateTime(ReqDate24)
                                                            Dim CrDrDate224 As Integer = CrDrDate24.ToOADate
                                                            ' CInt parses with the current culture and rounds
                                                            ' halves to even, so with "." as the decimal
                                                            ' separator "7.5 Days" becomes 8 and "2.5 Days"
                                                            ' becomes 2.
                                                            Dim balddate24 As Integer = CInt(BillWiseCredDays24.Replace(" Days", ""))
                                                            ' The day counts add to the serial: 45200 + 21 =
                                                            ' 45221.
                                                            Dim FinDate17 As Integer = CrDrDate224 + balddate24
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                Catch ex As Exception
                                                End Try
                                                ' This is six columns per allocation; cells past
                                                ' column 69 throw and are swallowed.
                                                BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                                AddedBillwise_Name = AddedBillwise_Name + BillWiseName24
                                                AddedBillwise_Type = AddedBillwise_Type + BillWiseType24
                                                AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount24
                                            Next
                                        ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                            ' This is the column-wise layout for the first entry.
                                            Dim BillWiseNameNodeItr2 As XmlNodeList = LedgerEntryNode224.SelectNodes("BILLALLOCATIONS.LIST")
                                            Dim BillWiseNameNodeItrCnt As Integer = 0
                                            For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                                BillWiseName24 = ""
                                                BillWiseType24 = ""
                                                BillWiseAmount24 = ""
                                                BillWiseCredDays24 = ""
                                                Billdate224 = ""
                                                '=> Fetch Name & Amount
                                                '===================================================
                                                Try
                                                    Try
                                                        BillWiseName24 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseType24 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseAmount24 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseCredDays24 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        Billdate224 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                    Catch ex As Exception
                                                    End Try

                                                    ' The first allocation shares the header row; later
                                                    ' ones add rows.
                                                    If BillWiseNameNodeItrCnt = 0 Then
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Add()
                                                        AddedRowCnt = AddedRowCnt + 1
                                                    End If
                                                    '=> Insert Data into DataGridView
                                                    '=======================================================
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName24
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType24

                                                    If BillWiseAmount24.Contains("-") Then
                                                        If BillWiseAmount24.Contains("=") Then
                                                            Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount24.Replace("-", "")
                                                        End If
                                                    Else
                                                        If BillWiseAmount24.Contains("=") Then
                                                            Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount24
                                                        End If
                                                    End If

                                                    Try
                                                        ' Credit days go into column 12.
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays24.Replace(" Days", "")
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        ' The raw period goes to column 13 when it contains
                                                        ' a minus sign.
                                                        If BillWiseCredDays24.Contains("-") Then
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays24
                                                        Else
                                                            ' The due date is the voucher date plus the days, as
                                                            ' an OA serial.
                                                            Dim CrDrDate24 As Date = Convert.ToDateTime(ReqDate24)
                                                            Dim CrDrDate224 As Integer = CrDrDate24.ToOADate
                                                            Dim balddate24 As Integer = CInt(BillWiseCredDays24.Replace(" Days", ""))
                                                            Dim FinDate17 As Integer = CrDrDate224 + balddate24
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                Catch ex As Exception
                                                End Try
                                                ' The counter only flags the first allocation.
                                                BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                                AddedBillwise_Name = AddedBillwise_Name + BillWiseName24
                                                AddedBillwise_Type = AddedBillwise_Type + BillWiseType24
                                                AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount24
                                            Next
                                        End If
                                    End If
                                Else

                                    '=> Update DataGridView
                                    '======================================================
                                    Try
                                        DGV_DisplayMonthWise.Refresh()
                                        ' The 70-column width is enforced before the next row.
                                        DGV_DisplayMonthWise.ColumnCount = 70

                                    Catch ex As Exception

                                    End Try

                                    ' Each later entry gets its own row, counted for label 4.
                                    DGV_DisplayMonthWise.Rows.Add()
                                    ' This row goes after the header row and after any allocation
                                    ' rows the earlier entries added.
                                    AddedRowCnt = AddedRowCnt + 1
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate24
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType24
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo24
                                    ' Narration is not repeated here.
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName24

                                    Dim GetLedName As String = ""
                                    Dim GetAmount As String = ""
                                    Try
                                        ' A missing LEDGERNAME also leaves the amount unread.
                                        GetLedName = LedgerEntryNode224.SelectSingleNode("LEDGERNAME").InnerText
                                        GetAmount = LedgerEntryNode224.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                    ' The sign and "=" rule is the same as on the header row.
                                    If GetAmount.Contains("-") Then
                                        If GetAmount.Contains("=") Then
                                            Dim amtarr As String() = GetAmount.Split("=")
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                        End If
                                    Else
                                        If GetAmount.Contains("=") Then
                                            Dim amtarr As String() = GetAmount.Split("=")
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                        End If
                                    End If

                                    'Fetch Bill Wise1 Name & Amount
                                    '=========================================
                                    If Chk_BillWise2.Checked = True Then
                                        ' This entry's row-wise groups start again at column 8.
                                        If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                            Dim BillWiseNameNodeItr2 As XmlNodeList = LedgerEntryNode224.SelectNodes("BILLALLOCATIONS.LIST")
                                            Dim BillWiseNameNodeItrCnt As Integer = 0
                                            For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                                BillWiseName24 = ""
                                                BillWiseType24 = ""
                                                BillWiseAmount24 = ""
                                                BillWiseCredDays24 = ""
                                                Billdate224 = ""
                                                '=> Fetch Name & Amount
                                                '===================================================
                                                Try
                                                    Try
                                                        BillWiseName24 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseType24 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseAmount24 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseCredDays24 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        Billdate224 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                    Catch ex As Exception
                                                    End Try

                                                    '=> Insert Data into DataGridView
                                                    '=======================================================
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName24
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType24

                                                    ' The amount column is picked by the minus sign.
                                                    If BillWiseAmount24.Contains("-") Then
                                                        If BillWiseAmount24.Contains("=") Then
                                                            Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount24.Replace("-", "")
                                                        End If
                                                    Else
                                                        If BillWiseAmount24.Contains("=") Then
                                                            Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount24
                                                        End If
                                                    End If

                                                    Try
                                                        ' The stripped period goes into the group's fifth
                                                        ' column.
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays24.Replace(" Days", "")
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        ' A minus-signed period moves to the sixth column as
                                                        ' raw text.
                                                        If BillWiseCredDays24.Contains("-") Then
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays24
                                                        Else
                                                            ' The due date is the voucher date serial plus the
                                                            ' days.
                                                            Dim CrDrDate24 As Date = Convert.ToDateTime(ReqDate24)
                                                            Dim CrDrDate224 As Integer = CrDrDate24.ToOADate
                                                            Dim balddate24 As Integer = CInt(BillWiseCredDays24.Replace(" Days", ""))
                                                            Dim FinDate17 As Integer = CrDrDate224 + balddate24
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                Catch ex As Exception
                                                End Try
                                                ' The next group begins six columns on.
                                                BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                                AddedBillwise_Name = AddedBillwise_Name + BillWiseName24
                                                AddedBillwise_Type = AddedBillwise_Type + BillWiseType24
                                                AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount24
                                            Next
                                        ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                            ' This is the column-wise layout for a later entry.
                                            Dim BillWiseNameNodeItr2 As XmlNodeList = LedgerEntryNode224.SelectNodes("BILLALLOCATIONS.LIST")
                                            Dim BillWiseNameNodeItrCnt As Integer = 0
                                            For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                                BillWiseName24 = ""
                                                BillWiseType24 = ""
                                                BillWiseAmount24 = ""
                                                BillWiseCredDays24 = ""
                                                Billdate224 = ""
                                                '=> Fetch Name & Amount
                                                '===================================================
                                                Try
                                                    Try
                                                        BillWiseName24 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseType24 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseAmount24 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        BillWiseCredDays24 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        Billdate224 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                    Catch ex As Exception
                                                    End Try

                                                    ' The first allocation stays on the entry's row.
                                                    If BillWiseNameNodeItrCnt = 0 Then
                                                    Else
                                                        ' Rows added here follow this later entry's own row.
                                                        DGV_DisplayMonthWise.Rows.Add()
                                                        AddedRowCnt = AddedRowCnt + 1
                                                    End If
                                                    '=> Insert Data into DataGridView
                                                    '=======================================================
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName24
                                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType24

                                                    If BillWiseAmount24.Contains("-") Then
                                                        If BillWiseAmount24.Contains("=") Then
                                                            Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount24.Replace("-", "")
                                                        End If
                                                    Else
                                                        If BillWiseAmount24.Contains("=") Then
                                                            Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount24
                                                        End If
                                                    End If

                                                    Try
                                                        ' Credit days go into column 12.
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays24.Replace(" Days", "")
                                                    Catch ex As Exception
                                                    End Try
                                                    Try
                                                        ' The raw text goes to column 13 when it is
                                                        ' minus-signed.
                                                        If BillWiseCredDays24.Contains("-") Then
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays24
                                                        Else
                                                            ' The parse follows the current culture; a failure
                                                            ' leaves column 13 empty.
                                                            Dim CrDrDate24 As Date = Convert.ToDateTime(ReqDate24)
                                                            Dim CrDrDate224 As Integer = CrDrDate24.ToOADate
                                                            Dim balddate24 As Integer = CInt(BillWiseCredDays24.Replace(" Days", ""))
                                                            Dim FinDate17 As Integer = CrDrDate224 + balddate24
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                Catch ex As Exception
                                                End Try
                                                ' The counter marks only the first allocation.
                                                BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                                AddedBillwise_Name = AddedBillwise_Name + BillWiseName24
                                                AddedBillwise_Type = AddedBillwise_Type + BillWiseType24
                                                AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount24
                                            Next
                                        End If
                                    End If
                                End If
                                ' The count is not reset before the two lists below.
                                LedCount24 = LedCount24 + 1
                            Next
                            'Fetch Ledger Name & Amount
                            '=========================================
                            Try
                                ' A failure here ends only the ALLLEDGERENTRIES rows of this
                                ' voucher.
                                Dim LEd2224 As XmlNodeList = TallyFullRptNode24.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each allLed As XmlNode In LEd2224
                                    ' This is true only when LEDGERENTRIES was empty.
                                    If LedCount24 = 0 Then
                                        Dim GetLedName As String = ""
                                        Dim GetAmount As String = ""
                                        Try
                                            GetLedName = allLed.SelectSingleNode("LEDGERNAME").InnerText
                                            GetAmount = allLed.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' The first ALLLEDGERENTRIES entry completes the header
                                        ' row.
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                        If GetAmount.Contains("-") Then
                                            If GetAmount.Contains("=") Then
                                                Dim amtarr As String() = GetAmount.Split("=")
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                            End If
                                        Else
                                            If GetAmount.Contains("=") Then
                                                Dim amtarr As String() = GetAmount.Split("=")
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                            End If
                                        End If

                                        'Fetch Bill Wise1 Name & Amount
                                        '=========================================
                                        If Chk_BillWise2.Checked = True Then
                                            ' These are the row-wise allocations of this entry.
                                            If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                                Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                                Dim BillWiseNameNodeItrCnt As Integer = 0
                                                For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                                    BillWiseName24 = ""
                                                    BillWiseType24 = ""
                                                    BillWiseAmount24 = ""
                                                    BillWiseCredDays24 = ""
                                                    Billdate224 = ""
                                                    '=> Fetch Name & Amount
                                                    '===================================================
                                                    Try
                                                        Try
                                                            BillWiseName24 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseType24 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseAmount24 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseCredDays24 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Billdate224 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                        Catch ex As Exception
                                                        End Try

                                                        '=> Insert Data into DataGridView
                                                        '=======================================================
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName24
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType24

                                                        ' The sign picks the amount column within the group.
                                                        If BillWiseAmount24.Contains("-") Then
                                                            If BillWiseAmount24.Contains("=") Then
                                                                Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                            Else
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount24.Replace("-", "")
                                                            End If
                                                        Else
                                                            If BillWiseAmount24.Contains("=") Then
                                                                Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                            Else
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount24
                                                            End If
                                                        End If

                                                        Try
                                                            ' " Days" is stripped.
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays24.Replace(" Days", "")
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            ' A minus in the period means the raw text is shown
                                                            ' instead of a day count.
                                                            If BillWiseCredDays24.Contains("-") Then
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays24
                                                            Else
                                                                ' The due date is the voucher date plus the days.
                                                                Dim CrDrDate24 As Date = Convert.ToDateTime(ReqDate24)
                                                                Dim CrDrDate224 As Integer = CrDrDate24.ToOADate
                                                                Dim balddate24 As Integer = CInt(BillWiseCredDays24.Replace(" Days", ""))
                                                                Dim FinDate17 As Integer = CrDrDate224 + balddate24
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Catch ex As Exception
                                                    End Try
                                                    ' The offset steps by one six-column group.
                                                    BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                                    AddedBillwise_Name = AddedBillwise_Name + BillWiseName24
                                                    AddedBillwise_Type = AddedBillwise_Type + BillWiseType24
                                                    AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount24
                                                Next
                                            ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                                ' This is the column-wise layout.
                                                Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                                Dim BillWiseNameNodeItrCnt As Integer = 0
                                                For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                                    BillWiseName24 = ""
                                                    BillWiseType24 = ""
                                                    BillWiseAmount24 = ""
                                                    BillWiseCredDays24 = ""
                                                    Billdate224 = ""
                                                    '=> Fetch Name & Amount
                                                    '===================================================
                                                    Try
                                                        Try
                                                            BillWiseName24 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseType24 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseAmount24 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseCredDays24 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Billdate224 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                        Catch ex As Exception
                                                        End Try

                                                        ' Later allocations add rows below.
                                                        If BillWiseNameNodeItrCnt = 0 Then
                                                        Else
                                                            ' The first all-ledger entry's later allocations add
                                                            ' rows right under the header row, since no
                                                            ' LEDGERENTRIES rows exist for this voucher.
                                                            DGV_DisplayMonthWise.Rows.Add()
                                                            AddedRowCnt = AddedRowCnt + 1
                                                        End If
                                                        '=> Insert Data into DataGridView
                                                        '=======================================================
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName24
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType24

                                                        If BillWiseAmount24.Contains("-") Then
                                                            If BillWiseAmount24.Contains("=") Then
                                                                Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                            Else
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount24.Replace("-", "")
                                                            End If
                                                        Else
                                                            If BillWiseAmount24.Contains("=") Then
                                                                Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                            Else
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount24
                                                            End If
                                                        End If

                                                        Try
                                                            ' Credit days go into column 12.
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays24.Replace(" Days", "")
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            ' The raw period goes to column 13 when it is
                                                            ' minus-signed.
                                                            If BillWiseCredDays24.Contains("-") Then
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays24
                                                            Else
                                                                ' The due date serial is built from the voucher
                                                                ' date.
                                                                Dim CrDrDate24 As Date = Convert.ToDateTime(ReqDate24)
                                                                Dim CrDrDate224 As Integer = CrDrDate24.ToOADate
                                                                Dim balddate24 As Integer = CInt(BillWiseCredDays24.Replace(" Days", ""))
                                                                Dim FinDate17 As Integer = CrDrDate224 + balddate24
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Catch ex As Exception
                                                    End Try
                                                    ' The counter only flags the first allocation.
                                                    BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                                    AddedBillwise_Name = AddedBillwise_Name + BillWiseName24
                                                    AddedBillwise_Type = AddedBillwise_Type + BillWiseType24
                                                    AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount24
                                                Next
                                            End If
                                        End If
                                    Else

                                        '=> Update DataGridView
                                        '======================================================
                                        Try
                                            ' Refresh and ColumnCount run before every extra row,
                                            ' so a column count changed between vouchers is set
                                            ' back to 70.
                                            DGV_DisplayMonthWise.Refresh()
                                            DGV_DisplayMonthWise.ColumnCount = 70

                                        Catch ex As Exception

                                        End Try

                                        ' Each later entry gets its own row.
                                        DGV_DisplayMonthWise.Rows.Add()
                                        AddedRowCnt = AddedRowCnt + 1
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate24
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType24
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo24
                                        ' Party is repeated on this row, but narration is not.
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName24

                                        Dim GetLedName As String = ""
                                        Dim GetAmount As String = ""
                                        Try
                                            GetLedName = allLed.SelectSingleNode("LEDGERNAME").InnerText
                                            GetAmount = allLed.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' A missing name leaves the ledger and amount empty.
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                        If GetAmount.Contains("-") Then
                                            If GetAmount.Contains("=") Then
                                                Dim amtarr As String() = GetAmount.Split("=")
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                            End If
                                        Else
                                            If GetAmount.Contains("=") Then
                                                Dim amtarr As String() = GetAmount.Split("=")
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                            End If
                                        End If

                                        'Fetch Bill Wise1 Name & Amount
                                        '=========================================
                                        If Chk_BillWise2.Checked = True Then
                                            ' Row-wise groups start at column 8 on this row.
                                            If Rb_Row_Wise_MW.Checked = True Then '=> Row Wise
                                                Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                                Dim BillWiseNameNodeItrCnt As Integer = 0
                                                For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                                    BillWiseName24 = ""
                                                    BillWiseType24 = ""
                                                    BillWiseAmount24 = ""
                                                    BillWiseCredDays24 = ""
                                                    Billdate224 = ""
                                                    '=> Fetch Name & Amount
                                                    '===================================================
                                                    Try
                                                        Try
                                                            BillWiseName24 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseType24 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseAmount24 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseCredDays24 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Billdate224 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                        Catch ex As Exception
                                                        End Try

                                                        '=> Insert Data into DataGridView
                                                        '=======================================================
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8 + BillWiseNameNodeItrCnt).Value = BillWiseName24
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9 + BillWiseNameNodeItrCnt).Value = BillWiseType24

                                                        ' The sign selects the group's third or fourth
                                                        ' column.
                                                        If BillWiseAmount24.Contains("-") Then
                                                            If BillWiseAmount24.Contains("=") Then
                                                                Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace("-₹ ", "")
                                                            Else
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10 + BillWiseNameNodeItrCnt).Value = BillWiseAmount24.Replace("-", "")
                                                            End If
                                                        Else
                                                            If BillWiseAmount24.Contains("=") Then
                                                                Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = amtarr(1).Replace(" ₹ ", "")
                                                            Else
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11 + BillWiseNameNodeItrCnt).Value = BillWiseAmount24
                                                            End If
                                                        End If

                                                        Try
                                                            ' The stripped period goes into the fifth column of
                                                            ' the group.
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays24.Replace(" Days", "")
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            ' A minus-signed period is kept as raw text.
                                                            If BillWiseCredDays24.Contains("-") Then
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12 + BillWiseNameNodeItrCnt).Value = ""
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = BillWiseCredDays24
                                                            Else
                                                                ' The due date is the voucher date serial plus the
                                                                ' days.
                                                                Dim CrDrDate24 As Date = Convert.ToDateTime(ReqDate24)
                                                                Dim CrDrDate224 As Integer = CrDrDate24.ToOADate
                                                                Dim balddate24 As Integer = CInt(BillWiseCredDays24.Replace(" Days", ""))
                                                                Dim FinDate17 As Integer = CrDrDate224 + balddate24
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13 + BillWiseNameNodeItrCnt).Value = FinDate17
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Catch ex As Exception
                                                    End Try
                                                    ' The offset advances by six.
                                                    BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 6
                                                    AddedBillwise_Name = AddedBillwise_Name + BillWiseName24
                                                    AddedBillwise_Type = AddedBillwise_Type + BillWiseType24
                                                    AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount24
                                                Next
                                            ElseIf Rb_Column_Wise_MW.Checked = True Then '=> Column Wise
                                                ' This is the column-wise layout.
                                                Dim BillWiseNameNodeItr2 As XmlNodeList = allLed.SelectNodes("BILLALLOCATIONS.LIST")
                                                Dim BillWiseNameNodeItrCnt As Integer = 0
                                                For Each BillWiseNameNode As XmlNode In BillWiseNameNodeItr2
                                                    BillWiseName24 = ""
                                                    BillWiseType24 = ""
                                                    BillWiseAmount24 = ""
                                                    BillWiseCredDays24 = ""
                                                    Billdate224 = ""
                                                    '=> Fetch Name & Amount
                                                    '===================================================
                                                    Try
                                                        Try
                                                            BillWiseName24 = BillWiseNameNode.SelectSingleNode("NAME").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseType24 = BillWiseNameNode.SelectSingleNode("BILLTYPE").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseAmount24 = BillWiseNameNode.SelectSingleNode("AMOUNT").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            BillWiseCredDays24 = BillWiseNameNode.SelectSingleNode("BILLCREDITPERIOD").InnerText
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            Billdate224 = BillWiseNameNode.SelectSingleNode("DATE").InnerText
                                                        Catch ex As Exception
                                                        End Try

                                                        ' The first allocation shares the row.
                                                        If BillWiseNameNodeItrCnt = 0 Then
                                                        Else
                                                            DGV_DisplayMonthWise.Rows.Add()
                                                            AddedRowCnt = AddedRowCnt + 1
                                                        End If
                                                        '=> Insert Data into DataGridView
                                                        '=======================================================
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(8).Value = BillWiseName24
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(9).Value = BillWiseType24

                                                        If BillWiseAmount24.Contains("-") Then
                                                            If BillWiseAmount24.Contains("=") Then
                                                                Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = amtarr(1).Replace("-₹ ", "")
                                                            Else
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(10).Value = BillWiseAmount24.Replace("-", "")
                                                            End If
                                                        Else
                                                            If BillWiseAmount24.Contains("=") Then
                                                                Dim amtarr As String() = BillWiseAmount24.Split("=")
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = amtarr(1).Replace(" ₹ ", "")
                                                            Else
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(11).Value = BillWiseAmount24
                                                            End If
                                                        End If

                                                        Try
                                                            ' Credit days go into column 12.
                                                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = BillWiseCredDays24.Replace(" Days", "")
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            ' The raw text goes to column 13 when it contains a
                                                            ' minus sign.
                                                            If BillWiseCredDays24.Contains("-") Then
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(12).Value = ""
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = BillWiseCredDays24
                                                            Else
                                                                ' The due date comes from the voucher date.
                                                                Dim CrDrDate24 As Date = Convert.ToDateTime(ReqDate24)
                                                                Dim CrDrDate224 As Integer = CrDrDate24.ToOADate
                                                                Dim balddate24 As Integer = CInt(BillWiseCredDays24.Replace(" Days", ""))
                                                                Dim FinDate17 As Integer = CrDrDate224 + balddate24
                                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(13).Value = FinDate17
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Catch ex As Exception
                                                    End Try
                                                    ' The counter marks only the first allocation.
                                                    BillWiseNameNodeItrCnt = BillWiseNameNodeItrCnt + 1
                                                    AddedBillwise_Name = AddedBillwise_Name + BillWiseName24
                                                    AddedBillwise_Type = AddedBillwise_Type + BillWiseType24
                                                    AddedBillwise_Amount = AddedBillwise_Amount + BillWiseAmount24
                                                Next
                                            End If
                                        End If
                                    End If
                                    ' The count carries into the inventory loop below.
                                    LedCount24 = LedCount24 + 1
                                Next
                            Catch ex As Exception
                            End Try


                            'Fetch Ledger Name & Amount
                            '=========================================
                            Try
                                ' In this branch, inventory accounting allocations get no bill
                                ' columns, so they never add to the accumulators.
                                Dim LEd222 As XmlNodeList = TallyFullRptNode24.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each allLed As XmlNode In LEd222
                                    ' This is true only when both ledger lists were empty.
                                    If LedCount24 = 0 Then
                                        Dim GetLedName As String = ""
                                        Dim GetAmount As String = ""
                                        Try
                                            GetLedName = allLed.SelectSingleNode("LEDGERNAME").InnerText
                                            GetAmount = allLed.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' The first allocation fills the header row's ledger and
                                        ' amount.
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                        If GetAmount.Contains("-") Then
                                            If GetAmount.Contains("=") Then
                                                Dim amtarr As String() = GetAmount.Split("=")
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                            End If
                                        Else
                                            If GetAmount.Contains("=") Then
                                                Dim amtarr As String() = GetAmount.Split("=")
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                            End If
                                        End If
                                    Else

                                        '=> Update DataGridView
                                        '======================================================
                                        Try
                                            DGV_DisplayMonthWise.Refresh()
                                            DGV_DisplayMonthWise.ColumnCount = 70

                                        Catch ex As Exception

                                        End Try

                                        ' Each later allocation gets its own row.
                                        DGV_DisplayMonthWise.Rows.Add()
                                        ' This row follows every row added for both ledger lists
                                        ' and their allocations.
                                        AddedRowCnt = AddedRowCnt + 1
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate24
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType24
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo24
                                        ' Narration is not repeated on this row.
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName24

                                        Dim GetLedName As String = ""
                                        Dim GetAmount As String = ""
                                        Try
                                            GetLedName = allLed.SelectSingleNode("LEDGERNAME").InnerText
                                            GetAmount = allLed.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' A missing LEDGERNAME leaves the amount unread too.
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetLedName
                                        If GetAmount.Contains("-") Then
                                            If GetAmount.Contains("=") Then
                                                Dim amtarr As String() = GetAmount.Split("=")
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                            Else
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetAmount.Replace("-", "")
                                            End If
                                        Else
                                            If GetAmount.Contains("=") Then
                                                Dim amtarr As String() = GetAmount.Split("=")
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetAmount.Replace("-", "")
                                            End If
                                        End If
                                    End If
                                    ' The count runs on across all three lists of the voucher.
                                    LedCount24 = LedCount24 + 1
                                Next
                            Catch ex As Exception
                            End Try

                            '===> Payroll Select
                        ElseIf SelectedVoucher2.Contains("Payroll") = True And LCase(GetVchType24) = LCase("payroll") Then
                            ' The scans below start from this index, which lies past every row of
                            ' earlier vouchers, so their pay heads are never merged into or
                            ' counted here.
                            Dim StartRow24 As Integer = DGV_DisplayMonthWise.RowCount
                            ' An exception escaping the pay head code ends this voucher's payroll
                            ' work here; rows already added stay in the grid and remain counted in
                            ' AddedRowCnt.
                            Try
                                '=> Update DataGridView
                                '======================================================
                                Try
                                    ' The 70-column width is enforced before the pay head rows are
                                    ' written.
                                    DGV_DisplayMonthWise.Refresh()
                                    DGV_DisplayMonthWise.ColumnCount = 70
                                Catch ex As Exception
                                End Try

                                ' This is the voucher's header row; the first pay head of the
                                ' first employee fills its cells 1, 4 and 5.
                                DGV_DisplayMonthWise.Rows.Add()
                                AddedRowCnt = AddedRowCnt + 1
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate24
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType24
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo24
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName24
                                ' Narration appears only on this header row.
                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(7).Value = GetNarration24

                                'Fetch Pay Head Name & Amount
                                '=========================================
                                Dim EmployeeNodes24 As XmlNodeList = TallyFullRptNode24.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                ' Pay heads come from the employee entries under CATEGORYENTRY; a
                                ' voucher without them keeps only the header row.
                                Dim EmpCount24 As Integer = 0
                                ' With no EMPLOYEEENTRIES.LIST the loop is skipped and both totals
                                ' below are 0, so the Salary Payable row is added and then
                                ' removed, leaving only the header row.
                                For Each EmployeeNode24 As XmlNode In EmployeeNodes24
                                    ' For the first employee, each pay head gets a row of its own.
                                    If EmpCount24 = 0 Then
                                        ' This reads only this employee's pay head allocations.
                                        Dim PayHeadNodes24 As XmlNodeList = EmployeeNode24.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        ' PayHeadCount24 is declared inside the If, but only the
                                        ' first employee ever takes this path.
                                        Dim PayHeadCount24 As Integer = 0
                                        ' These are declared once for all of the first employee's
                                        ' pay heads and are not cleared between them.
                                        Dim GetPayHead As String = ""
                                        Dim GetPayAmount As String = ""
                                        For Each PayHeadNode24 As XmlNode In PayHeadNodes24
                                            ' The first pay head writes onto the header row
                                            ' instead of adding one.
                                            If PayHeadCount24 = 0 Then
                                                ' If PAYHEADNAME is missing, AMOUNT is not read
                                                ' either, so the header row gets an empty name and
                                                ' "" in column 5, which the CDec totals below cannot
                                                ' convert.
                                                Try
                                                    GetPayHead = PayHeadNode24.SelectSingleNode("PAYHEADNAME").InnerText
                                                    GetPayAmount = PayHeadNode24.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                ' The pay head name takes the ledger column.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetPayHead
                                                ' The sign rule is the same as for ledger amounts.
                                                If GetPayAmount.Contains("-") Then
                                                    If GetPayAmount.Contains("=") Then
                                                        Dim amtarr As String() = GetPayAmount.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetPayAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If GetPayAmount.Contains("=") Then
                                                        Dim amtarr As String() = GetPayAmount.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        ' A positive amount without "=" is written as read.
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetPayAmount
                                                    End If
                                                End If
                                            Else
                                                Try
                                                    DGV_DisplayMonthWise.Refresh()
                                                    DGV_DisplayMonthWise.ColumnCount = 70
                                                Catch ex As Exception
                                                End Try

                                                ' Each further pay head of the first employee gets a
                                                ' new row.
                                                DGV_DisplayMonthWise.Rows.Add()
                                                AddedRowCnt = AddedRowCnt + 1
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate24
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType24
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo24
                                                ' These rows carry party but no narration.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(6).Value = GetPartyName24
                                                Try
                                                    ' Name and amount share one Try, so a missing name
                                                    ' leaves the previous pay head's values in place.
                                                    GetPayHead = PayHeadNode24.SelectSingleNode("PAYHEADNAME").InnerText
                                                    GetPayAmount = PayHeadNode24.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetPayHead
                                                If GetPayAmount.Contains("-") Then
                                                    If GetPayAmount.Contains("=") Then
                                                        Dim amtarr As String() = GetPayAmount.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetPayAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If GetPayAmount.Contains("=") Then
                                                        Dim amtarr As String() = GetPayAmount.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetPayAmount
                                                    End If
                                                End If
                                            End If
                                            ' Every pay head is counted, so only the first one
                                            ' uses the header row.
                                            PayHeadCount24 = PayHeadCount24 + 1
                                        Next
                                    Else
                                        ' For later employees, pay heads are merged by name into
                                        ' the rows of this voucher, or appended when new.
                                        Dim PayHeadNodes224 As XmlNodeList = EmployeeNode24.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim PayHeadCount224 As Integer = 0
                                        Dim GetPayHead2 As String = ""
                                        Dim GetPayAmount2 As String = ""
                                        ' Each pay head of this employee is processed in turn.
                                        For Each PayHeadNode224 As XmlNode In PayHeadNodes224
                                            Try
                                                ' Both reads share one Try; a missing name keeps the
                                                ' previous pay head's values.
                                                GetPayHead2 = PayHeadNode224.SelectSingleNode("PAYHEADNAME").InnerText
                                                GetPayAmount2 = PayHeadNode224.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            '=> Add to an existing pay head row
                                            Dim PayHeadFound As Boolean = False
                                            ' This stays 0 unless a match is found.
                                            Dim PayHeadRow As Integer = 0
                                            ' The search covers only rows added for this voucher.
                                            For RowIdx As Integer = StartRow24 To DGV_DisplayMonthWise.RowCount - 1
                                                ' The match is exact and case-sensitive, so "Basic"
                                                ' and "BASIC" become two rows.
                                                If DGV_DisplayMonthWise.Rows(RowIdx).Cells(1).Value = GetPayHead2 Then
                                                    ' Exit For keeps the first match, so if the first
                                                    ' employee listed a pay head twice, later amounts
                                                    ' always go into the earlier of those two rows.
                                                    PayHeadFound = True
                                                    PayHeadRow = RowIdx
                                                    Exit For
                                                End If
                                                PayHeadFound = False
                                            Next

                                            ' A match adds to the existing row instead of adding a
                                            ' new one.
                                            If PayHeadFound = True Then
                                                If GetPayAmount2.Contains("-") Then
                                                    If GetPayAmount2.Contains("=") Then
                                                        Dim amtarr As String() = GetPayAmount2.Split("=")
                                                        ' Merging converts both the cell and the new amount
                                                        ' with CDec, so fractional parts are kept. An unset
                                                        ' cell counts as 0. A
                                                        ' minus-signed amount therefore lands in column 4 of
                                                        ' the found row even when that row's first value was
                                                        ' in column 5, and the row then shows amounts in
                                                        ' both columns.
                                                        DGV_DisplayMonthWise.Rows(PayHeadRow).Cells(4).Value = CDec(DGV_DisplayMonthWise.Rows(PayHeadRow).Cells(4).Value) + CDec(amtarr(1).Replace("-₹ ", ""))
                                                    Else
                                                        ' If the found row holds "1200.00" in column 4 and
                                                        ' the new amount is "-300.50", the cell becomes the
                                                        ' Decimal 1500.50 rather than text.
                                                        DGV_DisplayMonthWise.Rows(PayHeadRow).Cells(4).Value = CDec(DGV_DisplayMonthWise.Rows(PayHeadRow).Cells(4).Value) + CDec(GetPayAmount2.Replace("-", ""))
                                                    End If
                                                Else
                                                    If GetPayAmount2.Contains("=") Then
                                                        Dim amtarr As String() = GetPayAmount2.Split("=")
                                                        ' The positive side adds into column 5 after
                                                        ' stripping " ₹ ".
                                                        DGV_DisplayMonthWise.Rows(PayHeadRow).Cells(5).Value = CDec(DGV_DisplayMonthWise.Rows(PayHeadRow).Cells(5).Value) + CDec(amtarr(1).Replace(" ₹ ", ""))
                                                    Else
                                                        ' A positive amount without "=" is converted as
                                                        ' read.
                                                        DGV_DisplayMonthWise.Rows(PayHeadRow).Cells(5).Value = CDec(DGV_DisplayMonthWise.Rows(PayHeadRow).Cells(5).Value) + CDec(GetPayAmount2)
                                                    End If
                                                End If
                                            Else
                                                Try
                                                    DGV_DisplayMonthWise.Refresh()
                                                    DGV_DisplayMonthWise.ColumnCount = 70
                                                Catch ex As Exception
                                                End Try

                                                ' A pay head not seen before gets its own row.
                                                DGV_DisplayMonthWise.Rows.Add()
                                                AddedRowCnt = AddedRowCnt + 1
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate24
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType24
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo24
                                                ' Rows for later employees carry date, type and
                                                ' number, but not party or narration.
                                                DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = GetPayHead2
                                                If GetPayAmount2.Contains("-") Then
                                                    If GetPayAmount2.Contains("=") Then
                                                        Dim amtarr As String() = GetPayAmount2.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = amtarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = GetPayAmount2.Replace("-", "")
                                                    End If
                                                Else
                                                    If GetPayAmount2.Contains("=") Then
                                                        Dim amtarr As String() = GetPayAmount2.Split("=")
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = amtarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        ' The amount is written as text, exactly as read.
                                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = GetPayAmount2
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                    ' Every employee after the first takes the merge path.
                                    EmpCount24 = EmpCount24 + 1
                                Next

                                'Adding Salary Payable
                                '------------------------------------
                                Dim SalaryPayableFound As Boolean = False
                                ' A balancing row is added only when no row of this voucher
                                ' already names Salary Payable.
                                For RowIdx2 As Integer = StartRow24 To DGV_DisplayMonthWise.RowCount - 1
                                    ' The comparison ignores case; an unset cell compares as
                                    ' empty.
                                    If LCase(DGV_DisplayMonthWise.Rows(RowIdx2).Cells(1).Value) = LCase("Salary Payable") Then
                                        SalaryPayableFound = True
                                        Exit For
                                    End If
                                Next

                                ' The voucher gets a balancing row when Salary Payable is absent.
                                If SalaryPayableFound = False Then
                                    Try
                                        DGV_DisplayMonthWise.Refresh()
                                        DGV_DisplayMonthWise.ColumnCount = 70
                                    Catch ex As Exception
                                    End Try

                                    ' The row is counted in AddedRowCnt as it is added.
                                    DGV_DisplayMonthWise.Rows.Add()
                                    AddedRowCnt = AddedRowCnt + 1
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(0).Value = ReqDate24
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(2).Value = GetVchType24
                                    ' Party and narration are not written on this balancing row.
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(3).Value = GetVchNo24

                                    ' Decimal totals are used here instead of CInt, so fractional
                                    ' parts count.
                                    Dim TotalDebit24 As Decimal = 0
                                    Dim TotalCredit24 As Decimal = 0
                                    ' The range includes the new row, whose unset amount cells add
                                    ' 0.
                                    For RowIdx3 As Integer = StartRow24 To DGV_DisplayMonthWise.RowCount - 1
                                        ' CDec of an unset cell is 0; text cells are parsed with
                                        ' the current culture.
                                        TotalDebit24 = TotalDebit24 + CDec(DGV_DisplayMonthWise.Rows(RowIdx3).Cells(4).Value)
                                        ' A cell holding "", written for a pay head without
                                        ' PAYHEADNAME or AMOUNT, makes CDec throw here. The Catch
                                        ' of the payroll Try then leaves this new row with only
                                        ' date, type and number.
                                        TotalCredit24 = TotalCredit24 + CDec(DGV_DisplayMonthWise.Rows(RowIdx3).Cells(5).Value)
                                    Next
                                    ' The row is named "Salary Payable" so a later scan finds it.
                                    DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' The balancing line puts column 4's total minus column 5's
                                    ' total into column 5: totals of 50000 and 42000 give 8000.
                                    ' When column 5's total is larger, the difference goes to column 4.
                                    If TotalDebit24 - TotalCredit24 < 0 Then
                                        ' With totals of 30000 in column 4 and 36000 in column 5,
                                        ' the difference of 6000 goes to column 4.
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(4).Value = TotalCredit24 - TotalDebit24
                                    Else
                                        DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - 1).Cells(5).Value = TotalDebit24 - TotalCredit24
                                    End If
                                    ' A zero difference means the rows already balance, so the row
                                    ' just added is taken out again.
                                    If TotalDebit24 - TotalCredit24 = 0 Then
                                        ' Equal totals reach the Else above first, so 0 is written
                                        ' into column 5 just before the row is removed.
                                        DGV_DisplayMonthWise.Rows.RemoveAt(DGV_DisplayMonthWise.RowCount - 1)
                                        ' The decrement keeps AddedRowCnt equal to the rows this
                                        ' voucher still has, so label 4 does not reach into the
                                        ' previous voucher's rows.
                                        AddedRowCnt = AddedRowCnt - 1
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            ' The payroll test does not look at the current checked item, so this
                            ' path runs on the loop's first pass whenever any item is checked.
                            ' Exit For then stops further passes, so the voucher is added only
                            ' once.
                            Exit For
                        End If

                    Next

                    '=> Remove Added Rows
4:
                    ' This follows the same rule as label 3: if no bill allocation text was
                    ' collected for this voucher, its rows are blanked, not removed. Here only
                    ' columns 0 to 34 are cleared, so anything a row-wise layout wrote from column
                    ' 35 onward stays in place. AddedRowCnt covers every row added for the voucher
                    ' over all passes of the checked-type loop, pay head rows included, and the
                    ' payroll code never appends to the three strings.
                    If AddedBillwise_Name = "" And AddedBillwise_Type = "" And AddedBillwise_Amount = "" Then
                        ' Counting back from the end, with AddedRowCnt 2 the loop clears rows
                        ' RowCount - 1 and RowCount - 2 and nothing earlier.
                        For Del_AddedRow As Integer = 1 To AddedRowCnt
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(0).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(1).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(2).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(3).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(4).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(5).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(6).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(7).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(8).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(9).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(10).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(11).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(12).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(13).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(14).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(15).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(16).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(17).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(18).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(19).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(20).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(21).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(22).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(23).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(24).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(25).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(26).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(27).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(28).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(29).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(30).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(31).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(32).Value = ""
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(33).Value = ""
                            ' Column 34 is the last one cleared. In row-wise layout the fifth
                            ' group, which starts at column 32, loses only its name, type and
                            ' minus-signed amount cells, and groups from the sixth onward are left
                            ' untouched.
                            DGV_DisplayMonthWise.Rows.Item(DGV_DisplayMonthWise.RowCount - Del_AddedRow).Cells(34).Value = ""
                        Next
                    End If

                Next
            Catch ex As Exception
            End Try

        End If
    End Sub

End Class
