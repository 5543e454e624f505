' Reads the voucher export in responseFromTallyServer and appends it to M_DGV_DisplayExt: one
' header row per voucher, then rows for further ledger lines, inventory accounting allocations and
' cost-centre entries. The All and Select branches run the same steps, and Select wraps the row
' building in a match against the checked voucher types. For each voucher the header fields are
' read first, then LEDGERENTRIES, ALLLEDGERENTRIES and inventory lines, which share one counter
' that decides which line fills the header row. Ary_TransWithoutCC_Month is filled during one
' voucher and read when the next one starts, and once more after the loop, so that read has to
' come before its Clear.
Imports System.IO
Imports System.Xml

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns responseFromTallyServer into rows of M_DGV_DisplayExt, one or more per voucher. Rows
    ''' are only appended and nothing here removes rows, so a second call adds below the first.
    ''' Layout: 0 date, 1 ledger, 2 voucher type, 3 voucher number, 4 amounts with a minus sign, 5
    ''' other amounts, 6 party, 7 narration. Columns 8 to 23 hold up to four category blocks; 24 to
    ''' 29 are only ever emptied and 30 is never written. Every exception is caught inside the
    ''' method, so bad input shows as missing or partial rows rather than an error.
    ''' </summary>
    Private Sub Optimise_Code4()
        ' This branch covers all voucher types; M_Rb_Ext_Select below keeps only checked types.
        ' With neither checked, the method does nothing.
        If M_Rb_Ext_All.Checked Then
            ' An empty response gets through this step unchanged but fails to parse, so it is sent
            ' to the file fallback below like any other malformed text.
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow in a document, so Load
                ' would reject the response. A space keeps the text length unchanged. A Nothing
                ' response throws here and is left as it is.
                responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            ' Any exception not caught further in ends the whole pass; rows added up to that point
            ' stay in the grid.
            Try
                ' A new XmlDocument is made on every call, so no parsed state carries over between
                ' calls; only the grid and the form-level lists persist.
                Dim xmlDoc As New XmlDocument()
                ' The inner Try separates a parse failure, which gets a second attempt from a
                ' file, from failures later in the pass, which end the pass.
                Try
                    ' New StringReader throws ArgumentNullException when responseFromTallyServer
                    ' is Nothing, so a Nothing response also takes the file fallback, with Nothing
                    ' as the argument to GetNewXMLFile.
                    xmlDoc.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' Only a parse failure reaches this path. GetNewXMLFile gets the same text and
                    ' the document is then read from the fixed file on the next line. If that load
                    ' also throws, the outer Catch ends the pass without adding rows.
                    GetNewXMLFile(responseFromTallyServer)
                    ' The path is built from pfFolderPath with a fixed sub-path. If that file is
                    ' absent or also malformed, Load throws out of this Catch into the outer one
                    ' before ThisNode is built, so the grid keeps only the rows it had before the
                    ' call.
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' This is an absolute path, so only VOUCHER elements under exactly
                ' ENVELOPE/BODY/DATA/COLLECTION are read, with names matched case-sensitively. No
                ' match gives zero rows.
                Dim ThisNode As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' Starting at the current row count means that, for the first voucher, the
                ' blanking step computes RowCount - Prev_FirstRow = 0 and so leaves rows from
                ' earlier calls untouched, even if Ary_TransWithoutCC_Month still holds flags from
                ' an earlier call. For example, with 12 rows already shown the count is 12 - 12 =
                ' 0.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Vouchers are handled in document order. Each pass first settles the previous
                ' voucher's flags and then builds this voucher's rows, so one voucher's blanking
                ' decision is always made one pass late.
                For Each voucher As XmlNode In ThisNode
                    ' An exception during the sweep is swallowed and stops it part-way, leaving
                    ' the rows above the failure point as they were. The current voucher is still
                    ' processed.
                    Try
                        ' This reads the flags the previous voucher left in
                        ' Ary_TransWithoutCC_Month, so it has to run before the Clear further
                        ' down. When no flag is "0", cells 0 to 29 of all that voucher's rows,
                        ' from Prev_FirstRow to the bottom, are emptied, inventory rows
                        ' included. A single "0" keeps every row. An empty list blanks nothing,
                        ' because the loop then runs 0 times. Blanked rows stay in the grid as
                        ' empty rows.
                        If Ary_TransWithoutCC_Month.Contains("0") Then
                        Else
                            ' The count covers every row added since the previous voucher's header
                            ' row, including its cost-centre and inventory rows. For example, with
                            ' Prev_FirstRow 20 and RowCount 24 it is 4, and the loop below clears
                            ' rows 23, 22, 21 and 20.
                            Dim TotalAryCt As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                            ' i = 1 is the newest row and the last i the voucher's first row.
                            For i As Integer = 1 To TotalAryCt
                                ' RowCount is read again on every access, but nothing in this loop
                                ' adds rows, so RowCount - i moves up by exactly one row per pass.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(0).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(1).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(2).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(3).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(4).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(5).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(6).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(7).Value = ""
                                ' Cells 8 to 23 hold the four Row-Wise category blocks and the
                                ' single Column-Wise block in 8 to 11. All of them are emptied
                                ' here, whichever layout filled them.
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
                                ' Any value that other code stored in columns 24 to 29 of these
                                ' rows is cleared as well.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(24).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(25).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(26).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(27).Value = ""
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(28).Value = ""
                                ' The sweep stops at index 29, so column 30 keeps whatever it
                                ' held.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(29).Value = ""
                            Next
                        End If
                    Catch ex As Exception
                    End Try


                    ' Re-declared for every voucher, so a missing element leaves "" or Nothing
                    ' instead of the previous voucher's value.
                    Dim trnsDate As String = "", VoucherTypeName As String = "", voucherNumber As String = "", PartyName As String = ""
                    ' Narration and Formatted_Date start as Nothing rather than "". A voucher with
                    ' no NARRATION, or with a DATE shorter than eight characters, therefore writes
                    ' Nothing into column 7 or column 0, which the grid shows as an empty cell.
                    Dim Narration As String = Nothing, Formatted_Date As String = Nothing
                    ' Amount starts as Nothing. That is why each read site sets it to "" before
                    ' reading, because Contains called on Nothing would throw a
                    ' NullReferenceException.
                    Dim Category1 As String = Nothing, CCName As String = Nothing, Amount As String = Nothing
                    ' LedName1 and Amount serve only a voucher's first line, the one that fills
                    ' the header row. LedName2 and Amount2 serve every line after it, each of
                    ' which gets its own row.
                    Dim LedName1 As String = Nothing, LedName2 As String = Nothing, Amount2 As String = Nothing, TransType1 As String = Nothing
                    ' The "NO" default means that a voucher with no ISOPTIONAL, or whose header
                    ' reads stopped earlier, keeps its number without the "(Optional)" prefix.
                    Dim IsOptional As String = "NO"
                    ' Clear runs after the blanking above and before the Attendance check, so even
                    ' a skipped voucher discards the previous voucher's flags. The last voucher
                    ' in the response is checked after the loop.
                    Ary_TransWithoutCC_Month.Clear()

                    ' SelectSingleNode returns Nothing for an absent child, and .InnerText on
                    ' Nothing then throws a NullReferenceException. Every Try around a read in
                    ' this method relies on that to detect a missing element.
                    Try
                        ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL share one Try. The
                        ' first missing element stops the reads after it; without VOUCHERTYPENAME,
                        ' for example, the number stays "" and IsOptional stays "NO".
                        trnsDate = voucher.SelectSingleNode("DATE").InnerText
                        ' If DATE is missing, the exception skips this read, so VoucherTypeName
                        ' stays "" and the Attendance test below never matches. Such a voucher
                        ' then produces rows even if it is an Attendance voucher.
                        VoucherTypeName = voucher.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        ' The string comparison inside this Try does not throw. Continue For
                        ' leaves through the Try straight to the next voucher.
                        Try
                            ' This uses VB's = on strings, so whether other casings such as
                            ' "attendance" are also skipped depends on the project's Option
                            ' Compare setting. The ISOPTIONAL test below avoids that dependence by
                            ' lowering both sides with LCase.
                            If VoucherTypeName = "Attendance" Then
                                ' Attendance vouchers produce no row. Continue For leaves the Try
                                ' and moves on after the flag list has already been cleared.
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try

                        ' A missing VOUCHERNUMBER stops the header reads here, so ISOPTIONAL is
                        ' not read either and column 3 shows "".
                        voucherNumber = voucher.SelectSingleNode("VOUCHERNUMBER").InnerText
                        ' Any value other than some casing of "yes", for example "No" or "",
                        ' leaves the number as it is.
                        IsOptional = voucher.SelectSingleNode("ISOPTIONAL").InnerText

                        ' Both sides go through LCase, so any casing of "Yes" matches. Number "12"
                        ' becomes "(Optional)12", with no space.
                        If LCase(IsOptional) = LCase("Yes") Then
                            ' The prefixed number is what every row of this voucher shows in
                            ' column 3, and it is also the value copied into
                            ' Previous_VoucherNumber in the Column-Wise step.
                            voucherNumber = "(Optional)" & voucherNumber
                        End If
                    Catch ex As Exception

                    End Try
                    ' PARTYNAME is read outside the header Try, so it is attempted even when DATE
                    ' or VOUCHERTYPENAME was missing.
                    Try
                        ' Each element has its own Try, so a voucher without PARTYNAME or
                        ' NARRATION still gets a row with that cell empty.
                        PartyName = voucher.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' InnerText returns the narration whole, including any line breaks in it,
                        ' and that text goes into one cell.
                        Narration = voucher.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    ' The date is formatted after every header read has run, so a header failure
                    ' after DATE, such as a missing VOUCHERTYPENAME, still leaves a formatted
                    ' date.
                    Try
                        ' The length test skips empty or short values. Longer text passes and only
                        ' its first eight characters are used, so "202304150" reads as day 15,
                        ' month 04, year 2023.
                        If trnsDate IsNot Nothing AndAlso trnsDate.Length >= 8 Then
                            ' DATE is split as yyyyMMdd, so "20230415" gives "15", "04" and
                            ' "2023". The CDate result is overwritten on the next line, so CDate
                            ' only decides which path runs. Both paths produce "15 " &
                            ' getMonthName("04") & " 2023", whether or not the current culture
                            ' accepts dd/MM/yyyy.
                            Formatted_Date = CStr(CDate((trnsDate.Substring(6, 2) & "/" & trnsDate.Substring(4, 2) & "/" & trnsDate.Substring(0, 4))))
                            ' getMonthName receives the two-digit month text with its leading
                            ' zero, such as "04". If it throws, the Catch below calls it again
                            ' with the same text, and a second exception would leave this Try.
                            Formatted_Date = (trnsDate.Substring(6, 2) & " " & getMonthName(trnsDate.Substring(4, 2)) & " " & trnsDate.Substring(0, 4))
                        End If
                    Catch ex As Exception
                        ' Same text as the Try path. A DATE shorter than eight characters, or a
                        ' missing DATE, never reaches here.
                        Formatted_Date = (trnsDate.Substring(6, 2) & " " & getMonthName(trnsDate.Substring(4, 2)) & " " & trnsDate.Substring(0, 4))
                    End Try
                    ' Refresh and the column reset run before each row that starts a voucher or a
                    ' ledger or inventory line. Rows appended for extra cost-centre entries rely
                    ' on the column count set here.
                    Try
                        M_DGV_DisplayExt.Refresh()
                        ' Setting ColumnCount to 31 before each new row keeps indexes 0 to 30
                        ' valid for the writes below. A data-bound grid throws here and the Catch
                        ' keeps its existing columns. Refresh repaints at once, so rows appear
                        ' while the loop is still running.
                        M_DGV_DisplayExt.ColumnCount = 31
                    Catch ex As Exception

                    End Try

                    ' This row is added before any line is read, so a voucher without ledger lines
                    ' still shows one row with date, type, number, party and narration.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' The header row is created before any line is read and whatever the line
                    ' reads later do, so every voucher that is not skipped as Attendance leaves at
                    ' least one row.
                    M_DGV_DisplayExt.Rows.Add()
                    ' RowCount - 1 is the row just added only when the grid has no new-row
                    ' placeholder. With AllowUserToAddRows True, Rows.Add inserts above the
                    ' placeholder, so RowCount - 1 would address the placeholder instead.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Formatted_Date
                    ' Column 1 and the amount columns 4 and 5 are not written here. The first line
                    ' that finds i1 = 0 fills them, and if no such line exists they stay empty.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherTypeName
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherNumber
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                    ' Column 7 is written only on this row, and every other row of the voucher
                    ' leaves it unset.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = Narration

                    ' Only direct children named LEDGERENTRIES.LIST are read; the dot is part of
                    ' the element name.
                    Dim getAllLine As XmlNodeList = voucher.SelectNodes("LEDGERENTRIES.LIST")
                    ' i1 is declared once per voucher and is not reset between the three line
                    ' lists. This lets the ALLLEDGERENTRIES and inventory loops tell whether the
                    ' header row is already taken.
                    Dim i1 As Integer = 0
                    ' An empty list skips this loop and leaves i1 at 0. This loop has no Try of
                    ' its own, so an exception from it would reach the outer Catch and end the
                    ' whole pass.
                    For Each voucherline As XmlNode In getAllLine
                        ' i1 counts lines across LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST and the
                        ' inventory allocations alike. Only the voucher's very first line, from
                        ' whichever list, fills the row added above; each later line appends its
                        ' own row. For example, 0 LEDGERENTRIES and 3 ALLLEDGERENTRIES lines give
                        ' 3 rows, and only the first carries the narration.
                        If i1 = 0 Then
                            ' Setting both to "" before the read means a failed read leaves "" and
                            ' not the previous line's text or Nothing, so the Contains tests below
                            ' are safe to call.
                            LedName1 = "" : Amount = ""
                            Try
                                ' LEDGERNAME and AMOUNT share one Try, so a missing LEDGERNAME
                                ' also leaves Amount at "" and the row shows an empty column 5.
                                LedName1 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                ' AMOUNT stays text. No number parsing is done, so the grid shows
                                ' the response's own format apart from the minus and currency
                                ' stripping below.
                                Amount = voucherline.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            ' When LEDGERNAME was missing, LedName1 is "", so column 1 of the
                            ' header row stays empty.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                            ' Amounts with a "-" anywhere go to column 4; all others, including an
                            ' empty one, go to column 5. With "=", only the text between the first
                            ' and second "=" is kept and the symbol prefix removed: "a = -₹
                            ' 800.00" keeps " 800.00", leading space included, while "a = ₹
                            ' 800.00" gives "800.00". Without "=", every "-" is stripped, so
                            ' "-800.00" becomes "800.00".
                            If Amount.Contains("-") Then
                                ' The "=" test chooses between the split form and the plain form,
                                ' so "-800.00" takes the Else path.
                                If Amount.Contains("=") Then
                                    ' Split keeps every piece, so with two "=" signs only the text
                                    ' between the first and second sign is used and the rest is
                                    ' dropped.
                                    Dim AmtDbt As String() = Amount.Split("=")
                                    ' Only the exact sequence minus, rupee sign, space is removed.
                                    ' A minus written any other way stays, so "100 = -50" puts "
                                    ' -50" in column 4.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                Else
                                    ' Every minus in the text is removed, not just a leading one,
                                    ' so "-1-2" is shown as "12".
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")

                                End If
                            Else
                                ' Any amount with no minus goes to column 5, including "" from a
                                ' failed read.
                                If Amount.Contains("=") Then
                                    Dim AmtCrd As String() = Amount.Split("=")

                                    ' Only " ₹ " with a space on each side is removed. "a = 800"
                                    ' keeps " 800" with its leading space, and "a =₹ 800" keeps "₹
                                    ' 800".
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                Else
                                    ' An empty Amount is written here as "", so a line without
                                    ' AMOUNT shows nothing in either amount column.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount

                                End If
                            End If
                        Else
                            ' Each LEDGERENTRIES line after the first gets a new row before its
                            ' values are read, so it never writes into the header row.
                            Try
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try

                            ' Later lines repeat date, type, number and party but leave column 7
                            ' empty, so the narration appears once per voucher.
                            M_DGV_DisplayExt.Rows.Add()
                            ' Columns 0, 2, 3 and 6 repeat the header values, so each row of the
                            ' voucher carries its own date, type, number and party.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Formatted_Date
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherTypeName
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherNumber
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName

                            ' Same reset as for the first line, so the previous line's ledger or
                            ' amount never leaks into this row when a read fails.
                            LedName2 = "" : Amount2 = ""

                            Try
                                LedName2 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                ' A missing LEDGERNAME skips this read, leaving Amount2 at "" and
                                ' both amount columns of this row empty.
                                Amount2 = voucherline.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            ' Column 1 of the new row is "" when LEDGERNAME was missing.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName2
                            ' The same minus and "=" rule as for the first line decides between
                            ' column 4 and column 5.
                            If Amount2.Contains("-") Then
                                If Amount2.Contains("=") Then
                                    Dim AmtDbt As String() = Amount2.Split("=")

                                    ' For example, "x = -₹ 1,200.00" becomes " 1,200.00" in column
                                    ' 4, keeping the space that came after the "=".
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                Else
                                    ' With no "=", "-450.00" becomes "450.00".
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount2.Replace("-", "")
                                End If

                            Else
                                If Amount2.Contains("=") Then
                                    Dim AmtCrd As String() = Amount2.Split("=")

                                    ' " ₹ " must have a space on each side to be removed, so "x =
                                    ' ₹ 90" gives "90".
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                Else
                                    ' A plain amount such as "90.00" is written as it is, and ""
                                    ' gives an empty cell.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount2
                                End If
                            End If

                        End If

                        ' The counter moves on even when LEDGERNAME or AMOUNT was missing, so a
                        ' first line whose reads failed still claims the header row.
                        i1 = i1 + 1
                    Next

                    ' One Try covers the whole list. An exception not caught inside ends the
                    ' remaining ALLLEDGERENTRIES lines of this voucher, but the inventory
                    ' allocations below are still read.
                    Try
                        ' ALLLEDGERENTRIES lines continue i1 from the LEDGERENTRIES loop, and only
                        ' these lines get cost-centre columns.
                        Dim getAllLine_1 As XmlNodeList = voucher.SelectNodes("ALLLEDGERENTRIES.LIST")
                        ' Lines are taken in document order. A voucher with both lists shows its
                        ' LEDGERENTRIES rows first, then these rows.
                        For Each voucherline As XmlNode In getAllLine_1

                            ' This is true only for the first ALLLEDGERENTRIES line of a voucher
                            ' that had no LEDGERENTRIES lines. That line then fills the header
                            ' row, cost-centre columns included when they are on.
                            If i1 = 0 Then
                                ' This reset matters because Amount may still hold a value from an
                                ' earlier voucher's line, since the voucher-level Dim runs again
                                ' but the reads below can fail.
                                LedName1 = "" : Amount = ""
                                Try
                                    LedName1 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                    ' As for LEDGERENTRIES, a missing LEDGERNAME also skips this
                                    ' AMOUNT read.
                                    Amount = voucherline.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' This writes into the header row, the same row that holds the
                                ' narration.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                ' The same minus and "=" routing as for the other ledger lines.
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim AmtDbt As String() = Amount.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")

                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim AmtCrd As String() = Amount.Split("=")

                                        ' For example, "x = ₹ 2,000.00" becomes "2,000.00" in
                                        ' column 5.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount

                                    End If
                                End If

                                ' Reset before the read so a line without bank allocations holds
                                ' Nothing, not the previous line's value. SelectSingleNode returns
                                ' only the first BANKALLOCATIONS.LIST match.
                                TransType1 = Nothing
                                ' The read is kept in its own Try, so a line without
                                ' BANKALLOCATIONS.LIST still reaches the cost-centre step.
                                Try
                                    TransType1 = voucherline.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try

                                ' Cost-centre columns need M_Chk_CostCentre1 checked and
                                ' DB_DisplayResults exactly "Row-Wise" or "Column-Wise". Any other
                                ' value leaves only the ledger columns.
                                If M_Chk_CostCentre1.Checked Then ' CostCentre
                                    ''' ROW WISE
                                    If DB_DisplayResults = "Row-Wise" Then


                                        ' Only the CATEGORYALLOCATIONS.LIST children of this
                                        ' ledger line are read. Category allocations elsewhere in
                                        ' the voucher are not seen.
                                        Dim getAllCategories As XmlNodeList = voucherline.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim N1 As Integer = 0

                                        ' The count decides between blanking this row (0) and
                                        ' filling the category blocks.
                                        N1 = getAllCategories.Count
                                        ' A ledger line with no category allocations has its whole
                                        ' row emptied, date, ledger and amounts included. The row
                                        ' itself stays as an empty row and column 30 is not
                                        ' touched. On the voucher's first line this is the row
                                        ' that also held the narration.
                                        If N1 = 0 Then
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
                                            Dim SLNO = 0
                                            Dim iAryCt = 0
                                            ' MainLine is the number of rows this ledger line
                                            ' spans so far, its own row included. 0 means no
                                            ' category has written an entry yet.
                                            Dim MainLine As Integer = 0
                                            ' Categories are taken in document order. The first
                                            ' one that writes an entry takes the ledger row and
                                            ' sets MainLine, whichever block it belongs to.
                                            For Each category As XmlNode In getAllCategories
                                                ' Clearing these three per category keeps a failed
                                                ' CATEGORY read from showing the previous category's
                                                ' name.
                                                Category1 = "" : CCName = "" : Amount = ""
                                                ' Reset for every category, so each category's first
                                                ' cost centre reuses an existing row and only its
                                                ' later entries append rows. Column-Wise below keeps
                                                ' one count for the whole line instead.
                                                iAryCt = 0
                                                ' Locals declared without an initializer inside a
                                                ' loop keep their values between iterations in VB.
                                                ' The explicit Nothing on the next line is what lets
                                                ' a failed index read leave Nothing rather than the
                                                ' previous pass's value.
                                                Dim Col1, Col2, Col3, Col4 As String
                                                ' Ary_ListOfCC is read again for every category, so
                                                ' the position-to-block mapping is whatever the list
                                                ' holds at that moment.
                                                Col1 = Nothing : Col2 = Nothing : Col3 = Nothing : Col4 = Nothing
                                                Try
                                                    ' Col1 to Col4 are the first four entries of
                                                    ' Ary_ListOfCC, read again for every category. An
                                                    ' out-of-range index throws and leaves that Col as
                                                    ' Nothing. VB's = treats Nothing as equal to "", so
                                                    ' an empty CATEGORY text matches the first Col that
                                                    ' is Nothing or empty.
                                                    Col1 = Ary_ListOfCC(0)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    ' If Ary_ListOfCC has fewer than two entries, Col2
                                                    ' stays Nothing. A category with empty CATEGORY text
                                                    ' then lands in block 12 to 15 whenever Col1 is a
                                                    ' non-empty name.
                                                    Col2 = Ary_ListOfCC(1)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Col3 = Ary_ListOfCC(2)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    ' Col3 and Col4 follow the same rule, feeding blocks
                                                    ' 16 to 19 and 20 to 23.
                                                    Col4 = Ary_ListOfCC(3)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    ' MainLine counts the rows this ledger line has
                                                    ' grown to. Once it exceeds 1, each category starts
                                                    ' writing at RowCount - MainLine, which is the
                                                    ' ledger line's own row, so categories sit side by
                                                    ' side in their column blocks instead of below each
                                                    ' other. For example, category A with 3 cost centres
                                                    ' fills rows R0 to R2 and sets MainLine to 3, so
                                                    ' category B's first entry goes to RowCount - 3 =
                                                    ' R0.
                                                    If MainLine > 1 Then
                                                        ' A category without a CATEGORY element throws here.
                                                        ' The Catch of the enclosing Try swallows it, so
                                                        ' iAryCt stays 0 and MainLine does not change.
                                                        Category1 = category.SelectSingleNode("CATEGORY").InnerText

                                                        ' This inner Try stops only the current category's
                                                        ' remaining entries. Entries already written stay in
                                                        ' the grid, and iAryCt keeps its partial count.
                                                        Try
                                                            ' The category's position in Ary_ListOfCC picks its
                                                            ' block: Col1 uses columns 8 to 11, Col2 12 to 15,
                                                            ' Col3 16 to 19 and Col4 20 to 23. Each block holds
                                                            ' category, cost-centre name, minus-signed amount
                                                            ' and other amount. A category at none of these four
                                                            ' positions writes nothing and adds no row, and a
                                                            ' name listed twice goes to its first position.
                                                            If Category1 = Col1 Then
                                                                ' Each COSTCENTREALLOCATIONS.LIST directly under the
                                                                ' category is one entry. A category with none writes
                                                                ' nothing and leaves iAryCt at 0.
                                                                Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                ' Entries are written in document order down the
                                                                ' rows of this ledger line.
                                                                For Each CostCentre1 As XmlNode In getAllCC1
                                                                    ' A missing NAME or AMOUNT throws to the Catch
                                                                    ' below, which ends this category's remaining
                                                                    ' allocations. Rows already written stay, and iAryCt
                                                                    ' keeps the count so far for the MainLine update.
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    ' NAME is read before AMOUNT. With NAME present and
                                                                    ' AMOUNT missing, nothing of this entry is written,
                                                                    ' because both cell writes come after these reads.
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    ' The first entry of a category always reuses a row
                                                                    ' that already exists. Only later entries add a row.
                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        ' Each further cost centre appends a row. Because
                                                                        ' CCRow stays fixed, RowCount - CCRow then moves
                                                                        ' down by one. In the example, B's second entry
                                                                        ' lands on R1 and the appended R3 stays empty in B's
                                                                        ' columns.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim CCRow As Integer = 0
                                                                    ' CCRow keeps the MainLine value from before this
                                                                    ' category started, and MainLine itself is updated
                                                                    ' only after the category ends.
                                                                    CCRow = MainLine
                                                                    ' The row is addressed relative to the end of the
                                                                    ' grid, so every Rows.Add shifts which row this
                                                                    ' index reaches.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(8).Value = Category1
                                                                    ' With MainLine 3 and RowCount 103, this writes row
                                                                    ' 100, the ledger line's own row. After one
                                                                    ' Rows.Add, RowCount is 104 and the same expression
                                                                    ' reaches row 101.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(9).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            ' The cost-centre amount follows the ledger amount
                                                                            ' rule: minus-signed text goes to column 10 and
                                                                            ' everything else to column 11.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(10).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            ' For example, "x = ₹ 500.00" puts "500.00" in
                                                                            ' column 11.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(11).Value = Amount

                                                                        End If
                                                                    End If
                                                                    ' iAryCt counts only entries whose NAME and AMOUNT
                                                                    ' were both read. It is the figure the MainLine
                                                                    ' update after this category uses.
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col2 Then
                                                                ' The same steps as the Col1 branch, but writing
                                                                ' block 12 to 15.
                                                                Dim getAllCC2 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC2
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim CCRow As Integer = 0
                                                                    CCRow = MainLine
                                                                    ' With MainLine 4 and RowCount 54, the first entry
                                                                    ' goes to row 50, the ledger line's row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(12).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(13).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(14).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(14).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(15).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(15).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col3 Then
                                                                ' The same steps, but writing block 16 to 19.
                                                                Dim getAllCC3 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC3
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim CCRow As Integer = 0
                                                                    CCRow = MainLine
                                                                    ' Column 16 takes the category name, 17 the cost
                                                                    ' centre, and 18 and 19 the two amount forms.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(16).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(17).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(18).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(18).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(19).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(19).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col4 Then
                                                                ' The same steps, but writing the fourth block, 20
                                                                ' to 23.
                                                                Dim getAllCC4 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC4
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim CCRow As Integer = 0
                                                                    CCRow = MainLine
                                                                    ' Column 20 takes the category name, 21 the cost
                                                                    ' centre, and 22 and 23 the two amount forms.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(20).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(21).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(22).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(22).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(23).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(23).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception

                                                        End Try
                                                    Else
                                                        ' This path is used while MainLine is 0 or 1, and
                                                        ' entries go to the newest row, RowCount - 1, which
                                                        ' is then the ledger line's own row.
                                                        Category1 = category.SelectSingleNode("CATEGORY").InnerText
                                                        ' When MainLine is 1, RowCount - 1 is the same row
                                                        ' that RowCount - MainLine would give, so both paths
                                                        ' agree. At 0 this category is the first to write,
                                                        ' and the ledger row is the newest row.
                                                        Try
                                                            ' Blocks are chosen by position, not by document
                                                            ' order, so a category listed third in Ary_ListOfCC
                                                            ' still goes to columns 16 to 19 even if it is the
                                                            ' first category in the response.
                                                            If Category1 = Col1 Then
                                                                Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC1
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        ' Later entries append below, so after three entries
                                                                        ' the line spans rows R0 to R2, and RowCount - 1
                                                                        ' points at R2.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    ' For the first entry this is the ledger line's own
                                                                    ' row, so its category and cost centre sit beside
                                                                    ' the ledger name and amount.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            ' An empty AMOUNT from the response is written here
                                                                            ' as "".
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col2 Then
                                                                Dim getAllCC2 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC2
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        ' The Col2 branch appends rows the same way, so
                                                                        ' while MainLine is 0 or 1 its entries go straight
                                                                        ' down from the ledger row.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    ' Block 12 to 15 receives the category, cost centre
                                                                    ' and amounts.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col3 Then
                                                                Dim getAllCC3 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC3
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        ' The same append rule for the third block.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' Block 16 to 19, written on the newest row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col4 Then
                                                                Dim getAllCC4 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC4
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        ' The same append rule for the fourth block.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' Block 20 to 23, written on the newest row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception

                                                        End Try
                                                    End If

                                                Catch ex As Exception

                                                End Try
                                                ' This keeps MainLine equal to the rows used so far.
                                                ' The first category sets it to its own count; later
                                                ' ones add their count less one, because their first
                                                ' entry reused an existing row. For example, 3 then
                                                ' 2 cost centres give 3, then 3 + 2 - 1 = 4,
                                                ' matching R0 to R3. A category that matches no Col
                                                ' or has no allocations leaves iAryCt at 0, which
                                                ' leaves MainLine as it was.
                                                If MainLine = 0 Then
                                                    ' The first category that writes sets MainLine to
                                                    ' its entry count. With one entry that is 1, which
                                                    ' keeps the next category on the RowCount - 1 path.
                                                    MainLine = iAryCt
                                                ElseIf iAryCt > 0 Then
                                                    ' A later category with one entry leaves MainLine
                                                    ' unchanged, since 1 - 1 = 0 rows were appended. One
                                                    ' with 4 entries after MainLine 2 gives 2 + 4 - 1 =
                                                    ' 5.
                                                    MainLine = MainLine + iAryCt - 1
                                                End If

                                                SLNO = SLNO + 4
                                            Next
                                        End If
                                        ''COLUMN WISE
                                    ElseIf DB_DisplayResults = "Column-Wise" Then
                                        ' Column-Wise ignores Ary_ListOfCC and puts entries one
                                        ' under another, so the row count of a line equals its
                                        ' total number of entries, with a minimum of one.
                                        Dim getAllCategories As XmlNodeList = voucherline.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim N1 As Integer = 0

                                        ' Unlike Row-Wise, a count of 0 does not blank the row
                                        ' here. The ledger row keeps its values and only records
                                        ' the "1" flag below.
                                        N1 = getAllCategories.Count
                                        ' One flag is added per ALLLEDGERENTRIES line, only in
                                        ' Column-Wise with Rb_Monthly_CCVouchers checked: "1" for
                                        ' a line without category allocations and "0" for a line
                                        ' with some. The next voucher's blanking step reads these.
                                        If Rb_Monthly_CCVouchers.Checked = True Then
                                            ' The flag is added before any category is read, so a
                                            ' line whose categories then fail part-way still
                                            ' counts as "0".
                                            If N1 = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If
                                        ' Declared once per ledger line, so only the line's very
                                        ' first cost centre uses the ledger row; every later one,
                                        ' from any category, appends a row. For example,
                                        ' categories with 2 and 3 cost centres give 1 + 4 = 5
                                        ' rows.
                                        Dim iAryCt = 0

                                        ' Categories are written in document order, each
                                        ' continuing straight below the previous one.
                                        For Each category As XmlNode In getAllCategories
                                            ' These resets keep a failed read from leaving the
                                            ' previous category's values behind.
                                            Category1 = "" : CCName = "" : Amount = ""

                                            ' Unlike Row-Wise, CATEGORY, NAME and AMOUNT are read
                                            ' outside any inner Try here. A missing one throws to
                                            ' the Catch around the whole ALLLEDGERENTRIES loop,
                                            ' which drops the rest of this line and all later
                                            ' ALLLEDGERENTRIES lines of the voucher. The inventory
                                            ' allocations are still read afterwards.
                                            Category1 = category.SelectSingleNode("CATEGORY").InnerText

                                            ' Every COSTCENTREALLOCATIONS.LIST under the category
                                            ' is written, with no match against Ary_ListOfCC.
                                            Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                            For Each CostCentre1 As XmlNode In getAllCC1
                                                CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                ' The row is always RowCount - 1, so once a row has
                                                ' been appended, later entries never go back up to
                                                ' the ledger row.
                                                If iAryCt = 0 Then
                                                Else
                                                    ' Each entry after the line's first adds one row
                                                    ' that has only columns 8 to 11 filled. Date, type,
                                                    ' number and party are not repeated on it.
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If
                                                ' Column-Wise stacks every category into columns 8
                                                ' to 11 whatever its place in Ary_ListOfCC, and
                                                ' columns 12 to 23 are not written in this layout.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category1
                                                ' Column 9 takes the cost-centre name from NAME.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CCName
                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then
                                                        Dim AmtCCDbt As String() = Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If Amount.Contains("=") Then
                                                        Dim AmtCCCrd As String() = Amount.Split("=")

                                                        ' For example, "x = ₹ 75.00" puts "75.00" in column
                                                        ' 11.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount

                                                    End If
                                                End If
                                                ' This count is shared by all categories of the
                                                ' line, which is why the second category's first
                                                ' entry appends a row.
                                                iAryCt = iAryCt + 1
                                            Next
                                            ' Set after every category, so they end up holding the
                                            ' last voucher that had at least one category
                                            ' allocation in Column-Wise. Lines without categories
                                            ' leave them unchanged.
                                            Previous_VoucherType = VoucherTypeName
                                            ' A later voucher with categories overwrites both
                                            ' values, so only the most recent one remains.
                                            Previous_VoucherNumber = voucherNumber
                                        Next
                                    End If
                                End If
                            Else
                                ' Every ALLLEDGERENTRIES line after the voucher's first gets its
                                ' own row here. It then goes through the same cost-centre step as
                                ' the first line, writing into this new row.
                                Try
                                    ' Each later ALLLEDGERENTRIES line gets a fresh row, so the
                                    ' cost-centre writes for that line start on its own row.
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try

                                ' The new row becomes RowCount - 1, so every write below for this
                                ' line starts here and never reaches rows of earlier lines.
                                M_DGV_DisplayExt.Rows.Add()
                                ' The date is repeated on each line's row, but the narration is
                                ' not.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Formatted_Date
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherTypeName
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherNumber
                                ' Column 6 repeats the party name read for the voucher.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName

                                ' This reset keeps the previous line's ledger and amount out of
                                ' this row when a read fails.
                                LedName2 = "" : Amount2 = ""

                                Try
                                    LedName2 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                    ' A missing LEDGERNAME skips this AMOUNT read, so both amount
                                    ' cells stay empty.
                                    Amount2 = voucherline.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' Column 1 gets "" when LEDGERNAME was missing.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName2
                                If Amount2.Contains("-") Then
                                    If Amount2.Contains("=") Then
                                        Dim AmtDbt As String() = Amount2.Split("=")

                                        ' With "=", only the text between the first and second "="
                                        ' is used, with "-₹ " removed.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount2.Replace("-", "")
                                    End If

                                Else
                                    If Amount2.Contains("=") Then
                                        Dim AmtCrd As String() = Amount2.Split("=")

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                    Else
                                        ' A plain amount without a minus or "=" is copied as it
                                        ' is.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount2
                                    End If
                                End If

                                ' Reset before the read so a line without bank allocations does
                                ' not keep the previous line's value.
                                TransType1 = Nothing
                                Try
                                    TransType1 = voucherline.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try

                                ' When the checkbox is off, this row keeps only the header, ledger
                                ' and amount columns.
                                If M_Chk_CostCentre1.Checked Then ' CostCentre
                                    ''' ROW WISE
                                    If DB_DisplayResults = "Row-Wise" Then


                                        ' Only this line's own category allocations are read.
                                        Dim getAllCategories As XmlNodeList = voucherline.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim N1 As Integer = 0

                                        ' A count of 0 blanks the row below, and any other count
                                        ' fills the category blocks.
                                        N1 = getAllCategories.Count
                                        ' Here the emptied row is the one just added for this
                                        ' line, so it remains as a blank row in the grid.
                                        If N1 = 0 Then
                                            ' The blanked row still counts in RowCount, so the
                                            ' next voucher's blanking step and the row-relative
                                            ' writes both treat it as a used row.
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
                                            ' These counters are local to this branch, so each
                                            ' later ledger line starts with MainLine 0.
                                            Dim SLNO = 0
                                            Dim iAryCt = 0
                                            Dim MainLine As Integer = 0
                                            ' The first category that writes takes this line's new
                                            ' row.
                                            For Each category As XmlNode In getAllCategories
                                                Category1 = "" : CCName = "" : Amount = ""
                                                ' The per-category reset gives Row-Wise its
                                                ' side-by-side layout, because each category's first
                                                ' entry reuses a row.
                                                iAryCt = 0
                                                Dim Col1, Col2, Col3, Col4 As String
                                                ' The explicit Nothing keeps a failed index read
                                                ' from showing an earlier pass's value.
                                                Col1 = Nothing : Col2 = Nothing : Col3 = Nothing : Col4 = Nothing
                                                Try
                                                    ' Position 0 of Ary_ListOfCC maps to columns 8 to
                                                    ' 11.
                                                    Col1 = Ary_ListOfCC(0)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Col2 = Ary_ListOfCC(1)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Col3 = Ary_ListOfCC(2)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    Col4 = Ary_ListOfCC(3)
                                                Catch ex As Exception

                                                End Try
                                                Try
                                                    ' The same MainLine rule as for the first line
                                                    ' applies; MainLine restarts at 0 for every ledger
                                                    ' line.
                                                    If MainLine > 1 Then
                                                        ' A missing CATEGORY throws to the enclosing Catch,
                                                        ' which leaves MainLine as it was.
                                                        Category1 = category.SelectSingleNode("CATEGORY").InnerText

                                                        ' An exception in an entry read stops only this
                                                        ' category's remaining entries.
                                                        Try
                                                            If Category1 = Col1 Then
                                                                Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC1
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        ' Appending moves the target of RowCount - CCRow
                                                                        ' down by one row.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim CCRow As Integer = 0
                                                                    CCRow = MainLine
                                                                    ' Rows of earlier ledger lines are never reached,
                                                                    ' because MainLine counts only this line's rows.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(8).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(9).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(10).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(11).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col2 Then
                                                                ' The same steps for the second block, 12 to 15.
                                                                Dim getAllCC2 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC2
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim CCRow As Integer = 0
                                                                    CCRow = MainLine
                                                                    ' With MainLine 2 and RowCount 31, the first entry
                                                                    ' goes to row 29, this line's own row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(12).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(13).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(14).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(14).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(15).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(15).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col3 Then
                                                                ' The same steps for the third block, 16 to 19.
                                                                Dim getAllCC3 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC3
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim CCRow As Integer = 0
                                                                    CCRow = MainLine
                                                                    ' Category, cost centre and amounts go to columns 16
                                                                    ' to 19.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(16).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(17).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(18).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(18).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(19).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(19).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col4 Then
                                                                ' The same steps for the fourth block, 20 to 23.
                                                                Dim getAllCC4 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC4
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim CCRow As Integer = 0
                                                                    CCRow = MainLine
                                                                    ' Category, cost centre and amounts go to columns 20
                                                                    ' to 23.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(20).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(21).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(22).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(22).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(23).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(23).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception

                                                        End Try
                                                    Else
                                                        ' On this path, with MainLine 0 or 1, writes go to
                                                        ' the newest row, which is this line's row or a row
                                                        ' the current category just appended.
                                                        Category1 = category.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            If Category1 = Col1 Then
                                                                Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC1
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        ' Appending here puts the next entry directly under
                                                                        ' the previous one in the same block.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    ' The first entry shares the row with this line's
                                                                    ' ledger name and amount.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col2 Then
                                                                Dim getAllCC2 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC2
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If

                                                                    ' Block 12 to 15 on the newest row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col3 Then
                                                                Dim getAllCC3 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC3
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' Block 16 to 19 on the newest row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            ElseIf Category1 = Col4 Then
                                                                Dim getAllCC4 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                For Each CostCentre1 As XmlNode In getAllCC4
                                                                    CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                    Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                    If iAryCt = 0 Then
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' Block 20 to 23 on the newest row.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = Category1
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CCName
                                                                    If Amount.Contains("-") Then
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCDbt As String() = Amount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Amount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If Amount.Contains("=") Then
                                                                            Dim AmtCCCrd As String() = Amount.Split("=")

                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Amount

                                                                        End If
                                                                    End If
                                                                    iAryCt = iAryCt + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception

                                                        End Try
                                                    End If

                                                Catch ex As Exception

                                                End Try
                                                ' Same update as for the first line: MainLine tracks
                                                ' the rows this ledger line occupies.
                                                If MainLine = 0 Then
                                                    ' The first category that writes sets the span of
                                                    ' this line to its own entry count.
                                                    MainLine = iAryCt
                                                ElseIf iAryCt > 0 Then
                                                    ' Later categories add their count less one, because
                                                    ' their first entry reused an existing row.
                                                    MainLine = MainLine + iAryCt - 1
                                                End If

                                                SLNO = SLNO + 4
                                            Next
                                        End If
                                        ''COLUMN WISE
                                    ElseIf DB_DisplayResults = "Column-Wise" Then
                                        ' Later lines in Column-Wise also stack every entry into
                                        ' columns 8 to 11.
                                        Dim getAllCategories As XmlNodeList = voucherline.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim N1 As Integer = 0

                                        ' 0 here records a "1" flag but leaves this row's values
                                        ' in place.
                                        N1 = getAllCategories.Count
                                        ' These flags are added for every later line too, so Count
                                        ' matches the number of ALLLEDGERENTRIES lines seen in
                                        ' Column-Wise.
                                        If Rb_Monthly_CCVouchers.Checked = True Then
                                            If N1 = 0 Then
                                                ' A single line without categories is enough for
                                                ' "1", but one "0" anywhere in the voucher keeps all
                                                ' its rows.
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If
                                        ' One count for the whole line, so every cost centre after
                                        ' the first appends a row.
                                        Dim iAryCt = 0

                                        ' Categories follow one another down the rows in document
                                        ' order.
                                        For Each category As XmlNode In getAllCategories
                                            Category1 = "" : CCName = "" : Amount = ""

                                            ' A missing CATEGORY throws past this line's remaining
                                            ' entries and past the voucher's later
                                            ' ALLLEDGERENTRIES lines.
                                            Category1 = category.SelectSingleNode("CATEGORY").InnerText

                                            Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                            ' Every entry is written, whatever the category's
                                            ' position in Ary_ListOfCC.
                                            For Each CostCentre1 As XmlNode In getAllCC1
                                                CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                If iAryCt = 0 Then
                                                Else
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If
                                                ' Stacked into columns 8 to 11 whatever the
                                                ' category.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category1
                                                ' Column 9 takes NAME from the entry.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CCName
                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then
                                                        Dim AmtCCDbt As String() = Amount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If Amount.Contains("=") Then
                                                        Dim AmtCCCrd As String() = Amount.Split("=")

                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount

                                                    End If
                                                End If
                                                ' Shared across categories, so every entry after
                                                ' this line's first appends a row.
                                                iAryCt = iAryCt + 1
                                            Next
                                            ' Set once per category, even for a category that had
                                            ' no entries.
                                            Previous_VoucherType = VoucherTypeName
                                            Previous_VoucherNumber = voucherNumber
                                        Next
                                    End If
                                End If

                            End If

                            ' The count carries into the inventory loop, so once any ledger line
                            ' exists an inventory allocation never reuses the voucher's first row.
                            i1 = i1 + 1
                        Next
                    Catch ex As Exception

                    End Try

                    ' This Try covers only the inventory allocations, so a failure here does not
                    ' affect the ledger rows already written.
                    Try
                        ' These are accounting allocations nested under inventory entries. They
                        ' get ledger and amount columns only, never cost-centre columns.
                        Dim getAllLine_1s As XmlNodeList = voucher.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        ' Only ACCOUNTINGALLOCATIONS.LIST elements directly under each
                        ' ALLINVENTORYENTRIES.LIST are read, in document order.
                        For Each voucherline As XmlNode In getAllLine_1s

                            ' The first allocation fills the voucher's first row only when the
                            ' voucher had no LEDGERENTRIES or ALLLEDGERENTRIES lines.
                            If i1 = 0 Then
                                ' i1 can also still be 0 when the first ALLLEDGERENTRIES line
                                ' threw in its Column-Wise step before i1 was advanced. The first
                                ' allocation then writes its ledger into that same header row.
                                LedName1 = "" : Amount = ""
                                Try
                                    LedName1 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount = voucherline.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' When i1 is 0, this fills the header row's ledger column.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                ' Same minus and "=" rule as for ledger lines: minus-signed text
                                ' goes to column 4 and everything else to column 5.
                                If Amount.Contains("-") Then
                                    If Amount.Contains("=") Then
                                        Dim AmtDbt As String() = Amount.Split("=")
                                        ' The same "=" split and "-₹ " removal as for ledger
                                        ' lines.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")

                                    End If
                                Else
                                    If Amount.Contains("=") Then
                                        Dim AmtCrd As String() = Amount.Split("=")

                                        ' The same " ₹ " removal, which needs a space on each side
                                        ' of the symbol.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount

                                    End If
                                End If

                            Else
                                ' Each later allocation gets a fresh row and is never merged with
                                ' a ledger row.
                                Try
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try

                                ' Each further allocation gets its own row without narration.
                                M_DGV_DisplayExt.Rows.Add()
                                ' Header values are repeated on each allocation's row, without
                                ' narration.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Formatted_Date
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherTypeName
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherNumber
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName

                                ' This reset keeps the previous allocation's values out of this
                                ' row when a read fails.
                                LedName2 = "" : Amount2 = ""

                                Try
                                    LedName2 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount2 = voucherline.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' Column 1 takes LEDGERNAME, or "" if it was missing.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName2
                                If Amount2.Contains("-") Then
                                    If Amount2.Contains("=") Then
                                        Dim AmtDbt As String() = Amount2.Split("=")

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount2.Replace("-", "")
                                    End If

                                Else
                                    If Amount2.Contains("=") Then
                                        Dim AmtCrd As String() = Amount2.Split("=")

                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                    Else
                                        ' A plain amount is copied as it is.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount2
                                    End If
                                End If

                            End If

                            ' i1 keeps counting, so only the first of several allocations can fill
                            ' the header row.
                            i1 = i1 + 1
                        Next


                    Catch ex As Exception

                    End Try

                Next
                ' The last voucher has no following voucher to run the check above, so
                ' it is checked here.
                If Ary_TransWithoutCC_Month.Count > 0 AndAlso Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' The Count > 0 test is needed because Not Contains("0") alone is also true
                    ' for an empty list. Without it, a last voucher that added no flags would be
                    ' blanked.
                    For r = Prev_FirstRow To M_DGV_DisplayExt.RowCount - 1
                        ' Columns 0 to 29, the same span as the sweep inside the loop, so column
                        ' 30 is left as it is.
                        For c = 0 To 29
                            ' For example, with Prev_FirstRow 80 and RowCount 83, rows 80, 81 and
                            ' 82 are emptied.
                            M_DGV_DisplayExt.Rows(r).Cells(c).Value = ""
                        Next
                    Next
                End If
            Catch ex As Exception

            End Try

        ElseIf M_Rb_Ext_Select.Checked Then

            ' A Nothing response is absorbed here and then fails again at New StringReader below.
            Try
                ' Same control-character replacement as in the All branch, for the same reason.
                responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            ' Exceptions not caught further in end the Select pass, keeping rows added up to that
            ' point.
            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    ' A Nothing or empty response also goes to the file fallback below.
                    xmlDoc.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' Same fallback as in the All branch: a second failure here ends the pass
                    ' through the outer Catch.
                    GetNewXMLFile(responseFromTallyServer)
                    ' The fallback reads the file from the same fixed path as the All branch.
                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' The same absolute path, so VOUCHER elements anywhere else in the document are
                ' not read.
                Dim ThisNode As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' Starting at the current row count means the first voucher's blanking step clears
                ' nothing.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Each voucher is still checked against the filter separately, in document order.
                For Each voucher As XmlNode In ThisNode
                    ' An exception during the sweep stops only the sweep, and the voucher is still
                    ' processed.
                    Try
                        ' This runs before the type filter and checks the preceding voucher's
                        ' flags. A voucher that did not match left an empty list, which blanks
                        ' nothing.
                        If Ary_TransWithoutCC_Month.Contains("0") Then
                        Else
                            ' Prev_FirstRow is updated for every non-Attendance voucher, matched
                            ' or not. After vouchers A (matched, rows 40 to 42) and B (no match),
                            ' B's start can blank rows 40 to 42, and C's start finds B's empty
                            ' list.
                            Dim TotalAryCt As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                            ' Rows are cleared from the bottom up, so with TotalAryCt 3 and
                            ' RowCount 60 the rows cleared are 59, 58 and 57.
                            For i As Integer = 1 To TotalAryCt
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
                                ' Column 30 is not cleared.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(29).Value = ""
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                    ' These variables are set again for every voucher, whether it matches the
                    ' filter or not.
                    Dim trnsDate As String = "", VoucherTypeName As String = "", voucherNumber As String = "", PartyName As String = ""
                    Dim Narration As String = Nothing, Formatted_Date As String = Nothing
                    Dim Category1 As String = Nothing, CCName As String = Nothing, Amount As String = Nothing
                    Dim LedName1 As String = Nothing, LedName2 As String = Nothing, Amount2 As String = Nothing, TransType1 As String = Nothing
                    ' Without ISOPTIONAL the number keeps its plain form.
                    Dim IsOptional As String = "NO"
                    ' Cleared for every voucher, matching or not, after the check above.
                    Ary_TransWithoutCC_Month.Clear()

                    ' A missing DATE skips the type read too, so an Attendance voucher without
                    ' DATE is not recognised and can match a checked type of "".
                    Try
                        trnsDate = voucher.SelectSingleNode("DATE").InnerText
                        ' The type read here is what is matched against M_Chk_Ext_VchType below.
                        VoucherTypeName = voucher.SelectSingleNode("VOUCHERTYPENAME").InnerText

                        Try
                            ' Attendance is skipped even when it is among the checked types.
                            If VoucherTypeName = "Attendance" Then
                                ' This skip happens before the filter and before Prev_FirstRow is
                                ' updated for the voucher.
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try

                        ' A missing VOUCHERNUMBER leaves "" and skips the ISOPTIONAL read.
                        voucherNumber = voucher.SelectSingleNode("VOUCHERNUMBER").InnerText
                        ' Values other than some casing of "yes" leave the number unchanged.
                        IsOptional = voucher.SelectSingleNode("ISOPTIONAL").InnerText

                        If LCase(IsOptional) = LCase("Yes") Then
                            ' For example, number "7" becomes "(Optional)7".
                            voucherNumber = "(Optional)" & voucherNumber
                        End If
                    Catch ex As Exception

                    End Try
                    ' PARTYNAME is read on its own, so its absence does not affect the header
                    ' reads.
                    Try
                        PartyName = voucher.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' NARRATION is read even if the voucher later matches no checked type.
                        Narration = voucher.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try

                    ' The date is formatted for every voucher that is not skipped, even one that
                    ' then matches nothing.
                    Try
                        ' A value of eight or more characters is split as yyyyMMdd. "20240101"
                        ' gives "01", "01" and "2024".
                        If trnsDate IsNot Nothing AndAlso trnsDate.Length >= 8 Then
                            ' Same yyyyMMdd split as the All branch. A DATE shorter than 8
                            ' characters, or a missing DATE, leaves the date empty.
                            Formatted_Date = CStr(CDate((trnsDate.Substring(6, 2) & "/" & trnsDate.Substring(4, 2) & "/" & trnsDate.Substring(0, 4))))
                            ' getMonthName receives the two-digit month text.
                            Formatted_Date = (trnsDate.Substring(6, 2) & " " & getMonthName(trnsDate.Substring(4, 2)) & " " & trnsDate.Substring(0, 4))
                        End If
                    Catch ex As Exception
                        ' Same text as the Try path. A DATE shorter than eight characters, or a
                        ' missing DATE, never reaches here.
                        Formatted_Date = (trnsDate.Substring(6, 2) & " " & getMonthName(trnsDate.Substring(4, 2)) & " " & trnsDate.Substring(0, 4))
                    End Try
                    ' A voucher produces rows only when some checked item matches; unlike the All
                    ' branch, a voucher with no match adds nothing at all.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' With no items checked, this loop runs 0 times and the voucher adds no rows,
                    ' although its header fields were read.
                    For j As Integer = 0 To M_Chk_Ext_VchType.CheckedItems.Count - 1

                        ' The item must be in SelectedVoucher1 and equal the voucher type ignoring
                        ' case, and And evaluates both sides. Each matching item emits the voucher
                        ' again, so a type listed twice among the checked items gives duplicate
                        ' rows.
                        If SelectedVoucher1.Contains(M_Chk_Ext_VchType.CheckedItems(j).ToString()) And LCase(VoucherTypeName) = LCase(M_Chk_Ext_VchType.CheckedItems(j).ToString()) Then
                            ' Refresh and the column reset run once per matched item, before its
                            ' header row.
                            Try
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try

                            ' This is the matched voucher's first row, and it is the only one that
                            ' carries the narration.
                            M_DGV_DisplayExt.Rows.Add()
                            ' Formatted_Date is Nothing when DATE was missing or short.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Formatted_Date
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherTypeName
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherNumber
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                            ' Narration goes only into this header row.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = Narration

                            ' The lines are selected again for each matched item, so a second
                            ' match builds the same rows again.
                            Dim getAllLine As XmlNodeList = voucher.SelectNodes("LEDGERENTRIES.LIST")
                            ' i1 restarts for every matched voucher and is shared by the three
                            ' line lists below, so only the first line overall fills the row
                            ' above.
                            Dim i1 As Integer = 0
                            ' An empty LEDGERENTRIES list leaves i1 at 0 for the lists below.
                            For Each voucherline As XmlNode In getAllLine
                                ' Only the first line of the first list that has lines fills the
                                ' header row.
                                If i1 = 0 Then
                                    ' This reset keeps an earlier voucher's values out of the
                                    ' header row when a read fails.
                                    LedName1 = "" : Amount = ""
                                    Try
                                        LedName1 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount = voucherline.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    ' Column 1 of the header row gets LEDGERNAME, or "" if it was
                                    ' missing.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                    ' Column 4 takes minus-signed text; with "=", only the part
                                    ' after the first "=" is kept.
                                    If Amount.Contains("-") Then
                                        If Amount.Contains("=") Then
                                            Dim AmtDbt As String() = Amount.Split("=")

                                            ' For example, "x = -₹ 300.00" gives " 300.00" in
                                            ' column 4.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Amount.Contains("=") Then
                                            Dim AmtCrd As String() = Amount.Split("=")

                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                        Else
                                            ' An empty amount is written as "" here.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount
                                        End If
                                    End If
                                Else
                                    ' Each later line gets its own row, created before its values
                                    ' are read.
                                    Try
                                        M_DGV_DisplayExt.Refresh()
                                        M_DGV_DisplayExt.ColumnCount = 31
                                    Catch ex As Exception

                                    End Try

                                    ' The new row takes the header values except narration.
                                    M_DGV_DisplayExt.Rows.Add()
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Formatted_Date
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherTypeName
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherNumber
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName
                                    ' This reset keeps the previous line's values out of this row
                                    ' when a read fails.
                                    LedName2 = "" : Amount2 = ""

                                    Try
                                        LedName2 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount2 = voucherline.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    ' Column 1 of this line's row gets LEDGERNAME, or "" if it was
                                    ' missing.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName2
                                    If Amount2.Contains("-") Then
                                        If Amount2.Contains("=") Then
                                            Dim AmtDbt As String() = Amount2.Split("=")

                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount2.Replace("-", "")
                                        End If

                                    Else
                                        If Amount2.Contains("=") Then
                                            Dim AmtCrd As String() = Amount2.Split("=")

                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount2
                                        End If
                                    End If
                                End If
                                ' The counter moves even when the line's reads failed.
                                i1 = i1 + 1
                            Next

                            ' This Try covers the ALLLEDGERENTRIES loop of one matched copy. A
                            ' failure here does not stop the inventory loop or a later matched
                            ' copy.
                            Try
                                ' ALLLEDGERENTRIES lines continue i1 from the LEDGERENTRIES loop,
                                ' and only these lines get cost-centre columns.
                                Dim getAllLine_1 As XmlNodeList = voucher.SelectNodes("ALLLEDGERENTRIES.LIST")
                                ' Lines are taken in document order after any LEDGERENTRIES rows.
                                For Each voucherline As XmlNode In getAllLine_1

                                    ' True only when the matched voucher had no LEDGERENTRIES
                                    ' lines.
                                    If i1 = 0 Then
                                        LedName1 = "" : Amount = ""
                                        Try
                                            LedName1 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = voucherline.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' This writes into the header row, which carries the
                                        ' narration.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim AmtDbt As String() = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")

                                            End If
                                        Else
                                            If Amount.Contains("=") Then
                                                Dim AmtCrd As String() = Amount.Split("=")

                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount

                                            End If
                                        End If

                                        TransType1 = Nothing
                                        Try
                                            TransType1 = voucherline.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try

                                        ' Cost-centre columns need the checkbox and an exact
                                        ' "Row-Wise" or "Column-Wise" value; otherwise only ledger
                                        ' columns are filled.
                                        If M_Chk_CostCentre1.Checked Then ' CostCentre
                                            ''' ROW WISE
                                            If DB_DisplayResults = "Row-Wise" Then


                                                ' Only this ledger line's own category allocations
                                                ' are read.
                                                Dim getAllCategories As XmlNodeList = voucherline.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim N1 As Integer = 0

                                                ' 0 blanks this row, and any other count fills the
                                                ' category blocks.
                                                N1 = getAllCategories.Count
                                                ' A line without category allocations has its whole
                                                ' row emptied; here that is the matched voucher's
                                                ' first row, narration included.
                                                If N1 = 0 Then
                                                    ' The blanked header row stays in the grid and still
                                                    ' counts in RowCount.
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
                                                    Dim SLNO = 0
                                                    Dim iAryCt = 0
                                                    Dim MainLine As Integer = 0
                                                    ' Categories are taken in document order, and the
                                                    ' first one that writes takes the ledger row.
                                                    For Each category As XmlNode In getAllCategories
                                                        Category1 = "" : CCName = "" : Amount = ""
                                                        ' The per-category reset gives the side-by-side
                                                        ' layout.
                                                        iAryCt = 0
                                                        Dim Col1, Col2, Col3, Col4 As String
                                                        ' The explicit Nothing keeps a failed index read
                                                        ' from showing a previous pass's value.
                                                        Col1 = Nothing : Col2 = Nothing : Col3 = Nothing : Col4 = Nothing
                                                        Try
                                                            ' Read again per category; a missing index leaves
                                                            ' that Col as Nothing, which equals "" under VB's =.
                                                            Col1 = Ary_ListOfCC(0)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            ' Position 1 maps to columns 12 to 15.
                                                            Col2 = Ary_ListOfCC(1)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Col3 = Ary_ListOfCC(2)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Col4 = Ary_ListOfCC(3)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            ' Above 1, each category starts at RowCount -
                                                            ' MainLine, the ledger line's own row, so categories
                                                            ' line up side by side.
                                                            If MainLine > 1 Then
                                                                ' A missing CATEGORY is swallowed by the enclosing
                                                                ' Catch and leaves MainLine as it was.
                                                                Category1 = category.SelectSingleNode("CATEGORY").InnerText

                                                                Try
                                                                    If Category1 = Col1 Then
                                                                        Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC1
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                ' Appending moves the target of RowCount - CCRow
                                                                                ' down by one row.
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            ' Each Rows.Add above moves RowCount - CCRow one row
                                                                            ' down, so successive entries fill successive rows
                                                                            ' of the line.
                                                                            Dim CCRow As Integer = 0
                                                                            ' CCRow stays at the value MainLine had when this
                                                                            ' category started.
                                                                            CCRow = MainLine
                                                                            ' With MainLine 3 and RowCount 73, the first entry
                                                                            ' goes to row 70, this line's row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(8).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(9).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(10).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(11).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col2 Then
                                                                        Dim getAllCC2 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC2
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim CCRow As Integer = 0
                                                                            CCRow = MainLine
                                                                            ' Block 12 to 15, starting at this line's own row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(12).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(13).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(14).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(14).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(15).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(15).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col3 Then
                                                                        Dim getAllCC3 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC3
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim CCRow As Integer = 0
                                                                            CCRow = MainLine
                                                                            ' Block 16 to 19, starting at this line's own row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(16).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(17).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(18).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(18).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(19).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(19).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col4 Then
                                                                        Dim getAllCC4 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC4
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim CCRow As Integer = 0
                                                                            CCRow = MainLine
                                                                            ' Block 20 to 23, starting at this line's own row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(20).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(21).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(22).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(22).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(23).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(23).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try
                                                            Else
                                                                ' With MainLine 0 or 1, writes go to the newest row.
                                                                Category1 = category.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If Category1 = Col1 Then
                                                                        Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC1
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                ' Appending here puts the next entry directly under
                                                                                ' the previous one.
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            ' The first entry shares the row with this line's
                                                                            ' ledger values.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col2 Then
                                                                        Dim getAllCC2 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC2
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            ' Block 12 to 15 on the newest row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col3 Then
                                                                        Dim getAllCC3 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC3
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Block 16 to 19 on the newest row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col4 Then
                                                                        Dim getAllCC4 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC4
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Block 20 to 23 on the newest row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try
                                                            End If

                                                        Catch ex As Exception

                                                        End Try
                                                        ' This keeps MainLine equal to the rows used: the
                                                        ' first count, then plus each later count less one.
                                                        ' A category with no written entries leaves it as it
                                                        ' was.
                                                        If MainLine = 0 Then
                                                            ' The first category that writes sets the span of
                                                            ' this line.
                                                            MainLine = iAryCt
                                                        ElseIf iAryCt > 0 Then
                                                            ' For example, MainLine 3 followed by a category of
                                                            ' 2 entries gives 3 + 2 - 1 = 4.
                                                            MainLine = MainLine + iAryCt - 1
                                                        End If

                                                        SLNO = SLNO + 4
                                                    Next
                                                End If
                                                ''COLUMN WISE
                                            ElseIf DB_DisplayResults = "Column-Wise" Then
                                                ' Column-Wise puts every entry one under another in
                                                ' columns 8 to 11.
                                                Dim getAllCategories As XmlNodeList = voucherline.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim N1 As Integer = 0

                                                ' 0 records a "1" flag but does not blank this row.
                                                N1 = getAllCategories.Count
                                                ' Column-Wise with Rb_Monthly_CCVouchers checked
                                                ' adds "1" for a line without categories and "0"
                                                ' otherwise; the next voucher's blanking reads
                                                ' these.
                                                If Rb_Monthly_CCVouchers.Checked = True Then
                                                    If N1 = 0 Then
                                                        ' The flag list fills only while
                                                        ' Rb_Monthly_CCVouchers is checked, so the blanking
                                                        ' steps do nothing otherwise.
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If
                                                ' One count per line, so every cost centre after the
                                                ' first, from any category, appends a row into
                                                ' columns 8 to 11.
                                                Dim iAryCt = 0
                                                ' Categories follow one another down the rows in
                                                ' document order.
                                                For Each category As XmlNode In getAllCategories
                                                    Category1 = "" : CCName = "" : Amount = ""

                                                    ' A missing CATEGORY, NAME or AMOUNT throws to the
                                                    ' Catch around the ALLLEDGERENTRIES loop and ends
                                                    ' this voucher's remaining ALLLEDGERENTRIES lines.
                                                    Category1 = category.SelectSingleNode("CATEGORY").InnerText

                                                    ' Every entry is written, whatever the category's
                                                    ' place in Ary_ListOfCC.
                                                    Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                    For Each CostCentre1 As XmlNode In getAllCC1
                                                        CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                        Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                        If iAryCt = 0 Then
                                                        Else
                                                            ' Each entry after this line's first appends a row
                                                            ' that has only columns 8 to 11 filled.
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If
                                                        ' Column 8 takes the category name for every entry
                                                        ' of that category.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category1
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CCName
                                                        If Amount.Contains("-") Then
                                                            If Amount.Contains("=") Then
                                                                Dim AmtCCDbt As String() = Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                            End If
                                                        Else
                                                            If Amount.Contains("=") Then
                                                                Dim AmtCCCrd As String() = Amount.Split("=")

                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount

                                                            End If
                                                        End If
                                                        iAryCt = iAryCt + 1
                                                    Next
                                                    ' Both keep the latest matched voucher that had
                                                    ' category entries in Column-Wise.
                                                    Previous_VoucherType = VoucherTypeName
                                                    Previous_VoucherNumber = voucherNumber
                                                Next
                                            End If
                                        End If
                                    Else
                                        ' Every ALLLEDGERENTRIES line after the first gets its own
                                        ' row and then the same cost-centre step.
                                        Try
                                            ' Each later ALLLEDGERENTRIES line gets a fresh row.
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31
                                        Catch ex As Exception

                                        End Try

                                        ' The new row is where this line's cost-centre writes
                                        ' start.
                                        M_DGV_DisplayExt.Rows.Add()
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Formatted_Date
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherTypeName
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherNumber
                                        ' Column 6 repeats the party name.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName

                                        ' This reset keeps the previous line's values out of this
                                        ' row when a read fails.
                                        LedName2 = "" : Amount2 = ""

                                        Try
                                            LedName2 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount2 = voucherline.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' Column 1 gets LEDGERNAME, or "" if it was missing.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName2
                                        If Amount2.Contains("-") Then
                                            If Amount2.Contains("=") Then
                                                Dim AmtDbt As String() = Amount2.Split("=")

                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount2.Replace("-", "")
                                            End If

                                        Else
                                            If Amount2.Contains("=") Then
                                                Dim AmtCrd As String() = Amount2.Split("=")

                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount2
                                            End If
                                        End If

                                        TransType1 = Nothing
                                        Try
                                            TransType1 = voucherline.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try

                                        ' The same gate as for the first line.
                                        If M_Chk_CostCentre1.Checked Then ' CostCentre
                                            ''' ROW WISE
                                            If DB_DisplayResults = "Row-Wise" Then


                                                ' Only this line's own category allocations are
                                                ' read.
                                                Dim getAllCategories As XmlNodeList = voucherline.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim N1 As Integer = 0

                                                N1 = getAllCategories.Count
                                                ' Here the emptied row is the one just added for
                                                ' this line.
                                                If N1 = 0 Then
                                                    ' The row just added for this line is emptied, and
                                                    ' it still counts in RowCount.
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
                                                    ' These counters are local to this branch, so
                                                    ' MainLine starts at 0 for each line.
                                                    Dim SLNO = 0
                                                    Dim iAryCt = 0
                                                    Dim MainLine As Integer = 0
                                                    ' The first category that writes takes this line's
                                                    ' new row.
                                                    For Each category As XmlNode In getAllCategories
                                                        Category1 = "" : CCName = "" : Amount = ""
                                                        ' The per-category reset gives the side-by-side
                                                        ' layout.
                                                        iAryCt = 0
                                                        Dim Col1, Col2, Col3, Col4 As String
                                                        Col1 = Nothing : Col2 = Nothing : Col3 = Nothing : Col4 = Nothing
                                                        Try
                                                            Col1 = Ary_ListOfCC(0)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Col2 = Ary_ListOfCC(1)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Col3 = Ary_ListOfCC(2)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            Col4 = Ary_ListOfCC(3)
                                                        Catch ex As Exception

                                                        End Try
                                                        Try
                                                            ' Same side-by-side rule: above 1, writes start at
                                                            ' the ledger line's own row.
                                                            If MainLine > 1 Then
                                                                ' A missing CATEGORY is swallowed by the enclosing
                                                                ' Catch and leaves MainLine as it was.
                                                                Category1 = category.SelectSingleNode("CATEGORY").InnerText

                                                                Try
                                                                    If Category1 = Col1 Then
                                                                        Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC1
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                ' Appending moves the target of RowCount - CCRow
                                                                                ' down by one row.
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            Dim CCRow As Integer = 0
                                                                            CCRow = MainLine
                                                                            ' With MainLine 2 and RowCount 12, the first entry
                                                                            ' goes to row 10, this line's row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(8).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(9).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(10).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(11).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col2 Then
                                                                        Dim getAllCC2 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC2
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim CCRow As Integer = 0
                                                                            CCRow = MainLine
                                                                            ' Block 12 to 15, starting at this line's own row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(12).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(13).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(14).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(14).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(15).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(15).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col3 Then
                                                                        Dim getAllCC3 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC3
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim CCRow As Integer = 0
                                                                            CCRow = MainLine
                                                                            ' Block 16 to 19, starting at this line's own row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(16).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(17).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(18).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(18).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(19).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(19).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col4 Then
                                                                        Dim getAllCC4 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC4
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim CCRow As Integer = 0
                                                                            CCRow = MainLine
                                                                            ' Block 20 to 23, starting at this line's own row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(20).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(21).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(22).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(22).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(23).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - CCRow).Cells(23).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try
                                                            Else
                                                                ' With MainLine 0 or 1, writes go to the newest row.
                                                                Category1 = category.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If Category1 = Col1 Then
                                                                        Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC1
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            ' Block 8 to 11 on the newest row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col2 Then
                                                                        Dim getAllCC2 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC2
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If

                                                                            ' Block 12 to 15 on the newest row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col3 Then
                                                                        Dim getAllCC3 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC3
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Block 16 to 19 on the newest row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    ElseIf Category1 = Col4 Then
                                                                        Dim getAllCC4 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                                        For Each CostCentre1 As XmlNode In getAllCC4
                                                                            CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                                            Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                                            If iAryCt = 0 Then
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Block 20 to 23 on the newest row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = Category1
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = CCName
                                                                            If Amount.Contains("-") Then
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCDbt As String() = Amount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = Amount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If Amount.Contains("=") Then
                                                                                    Dim AmtCCCrd As String() = Amount.Split("=")

                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = Amount

                                                                                End If
                                                                            End If
                                                                            iAryCt = iAryCt + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception

                                                                End Try
                                                            End If

                                                        Catch ex As Exception

                                                        End Try
                                                        ' MainLine restarts at 0 for each ledger line,
                                                        ' because it is declared inside this branch.
                                                        If MainLine = 0 Then
                                                            ' The first category that writes sets the span of
                                                            ' this line.
                                                            MainLine = iAryCt
                                                        ElseIf iAryCt > 0 Then
                                                            ' Later categories add their count less one.
                                                            MainLine = MainLine + iAryCt - 1
                                                        End If

                                                        SLNO = SLNO + 4
                                                    Next
                                                End If
                                                ''COLUMN WISE
                                            ElseIf DB_DisplayResults = "Column-Wise" Then
                                                ' Column-Wise for later lines puts every entry one
                                                ' under another in columns 8 to 11.
                                                Dim getAllCategories As XmlNodeList = voucherline.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim N1 As Integer = 0

                                                N1 = getAllCategories.Count
                                                ' One flag per line, so the count of flags matches
                                                ' the ALLLEDGERENTRIES lines seen in this layout.
                                                If Rb_Monthly_CCVouchers.Checked = True Then
                                                    ' One flag per line. A single "0" keeps every row of
                                                    ' the matched voucher.
                                                    If N1 = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If
                                                ' One count per line, so every entry after the
                                                ' line's first appends a row.
                                                Dim iAryCt = 0
                                                ' Categories follow one another in document order.
                                                For Each category As XmlNode In getAllCategories
                                                    Category1 = "" : CCName = "" : Amount = ""

                                                    Category1 = category.SelectSingleNode("CATEGORY").InnerText

                                                    Dim getAllCC1 As XmlNodeList = category.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                    For Each CostCentre1 As XmlNode In getAllCC1
                                                        CCName = CostCentre1.SelectSingleNode("NAME").InnerText
                                                        Amount = CostCentre1.SelectSingleNode("AMOUNT").InnerText

                                                        If iAryCt = 0 Then
                                                        Else
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If
                                                        ' Column 8 takes the category name for every entry.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = Category1
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = CCName
                                                        If Amount.Contains("-") Then
                                                            If Amount.Contains("=") Then
                                                                Dim AmtCCDbt As String() = Amount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = AmtCCDbt(1).Replace("-₹ ", "")

                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                            End If
                                                        Else
                                                            If Amount.Contains("=") Then
                                                                Dim AmtCCCrd As String() = Amount.Split("=")

                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = AmtCCCrd(1).Replace(" ₹ ", "")

                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = Amount

                                                            End If
                                                        End If
                                                        iAryCt = iAryCt + 1
                                                    Next
                                                    ' Both keep the latest voucher that had category
                                                    ' entries in Column-Wise.
                                                    Previous_VoucherType = VoucherTypeName
                                                    Previous_VoucherNumber = voucherNumber
                                                Next
                                            End If
                                        End If

                                    End If

                                    ' The count carries into the inventory loop below.
                                    i1 = i1 + 1
                                Next
                            Catch ex As Exception

                            End Try

                            ' Inventory allocations are read for every matched copy, after its
                            ' ledger lines.
                            Try
                                ' Inventory accounting allocations get ledger and amount columns
                                ' only.
                                Dim getAllLine_1s As XmlNodeList = voucher.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                ' Allocations are taken in document order.
                                For Each voucherline As XmlNode In getAllLine_1s

                                    ' This holds only when the matched voucher had no
                                    ' LEDGERENTRIES or ALLLEDGERENTRIES lines.
                                    If i1 = 0 Then
                                        ' This reset keeps earlier values out of the header row
                                        ' when a read fails.
                                        LedName1 = "" : Amount = ""
                                        Try
                                            LedName1 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount = voucherline.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' The header row's ledger column is filled only when i1 is
                                        ' still 0.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName1
                                        If Amount.Contains("-") Then
                                            If Amount.Contains("=") Then
                                                Dim AmtDbt As String() = Amount.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")

                                            End If
                                        Else
                                            If Amount.Contains("=") Then
                                                Dim AmtCrd As String() = Amount.Split("=")

                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount

                                            End If
                                        End If

                                    Else
                                        ' Each later allocation gets a fresh row.
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31
                                        Catch ex As Exception

                                        End Try

                                        ' The new row repeats the header values without narration.
                                        M_DGV_DisplayExt.Rows.Add()
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = Formatted_Date
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = VoucherTypeName
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = voucherNumber
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = PartyName

                                        LedName2 = "" : Amount2 = ""

                                        Try
                                            ' A missing LEDGERNAME skips the AMOUNT read.
                                            LedName2 = voucherline.SelectSingleNode("LEDGERNAME").InnerText
                                            Amount2 = voucherline.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = LedName2
                                        If Amount2.Contains("-") Then
                                            If Amount2.Contains("=") Then
                                                Dim AmtDbt As String() = Amount2.Split("=")

                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = AmtDbt(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Amount2.Replace("-", "")
                                            End If

                                        Else
                                            If Amount2.Contains("=") Then
                                                Dim AmtCrd As String() = Amount2.Split("=")

                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = AmtCrd(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Amount2
                                            End If
                                        End If

                                    End If

                                    ' i1 keeps counting, so only one allocation can fill the
                                    ' header row.
                                    i1 = i1 + 1
                                Next


                            Catch ex As Exception

                            End Try


                        End If
                    Next
                Next
                ' The last voucher has no following voucher to run the check above, so
                ' it is checked here.
                If Ary_TransWithoutCC_Month.Count > 0 AndAlso Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' The range runs from the last non-Attendance voucher's first row to the
                    ' bottom. For a last voucher that matched nothing, the list is empty and this
                    ' is not reached.
                    For r = Prev_FirstRow To M_DGV_DisplayExt.RowCount - 1
                        ' Columns 0 to 29, so column 30 is left as it is.
                        For c = 0 To 29
                            ' For example, with Prev_FirstRow 5 and RowCount 7, rows 5 and 6 are
                            ' emptied.
                            M_DGV_DisplayExt.Rows(r).Cells(c).Value = ""
                        Next
                    Next
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub
End Class
