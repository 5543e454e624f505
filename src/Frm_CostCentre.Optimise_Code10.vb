' Turns the XML voucher export in responseFromTallyServer into rows of M_DGV_DisplayExt by walking
' the VOUCHER elements once, either for every voucher or only for checked voucher types. For each
' voucher the header fields are read and a first row is added. LEDGERENTRIES, ALLLEDGERENTRIES and
' the inventory accounting allocations are then placed in that order, sharing one counter so that
' only the first entry reuses that row. With M_Chk_CostCentre1 checked, category allocations are
' laid out by GlobalVariable1.DB_DisplayResults against the first four entries of Ary_ListOfCC.
' Ary_TransWithoutCC_Month and Prev_FirstRow carry one voucher's flags and first row into the next
' pass, where that voucher's rows may be emptied.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports System.Xml
Imports WINCER_PF.Oracle_DB_Connection
Imports WINCER_PF.WincerMasterDbInterface
Imports WINCER_GRD
Imports WINCER_PF
Imports WINCER_PF.ClsMasterGrid
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports ExcelFont = Microsoft.Office.Interop.Excel.XlFontUnderlineStyle
Imports ExcelColor = System.Drawing.Color
Imports Newtonsoft.Json
Imports Microsoft.Win32.TaskScheduler


Partial Public Class Frm_CostCentre
    Inherits Form

    ''' <summary>
    ''' Parses the voucher export held in responseFromTallyServer and appends rows to
    ''' M_DGV_DisplayExt. Rows are only ever added here, except for a zero Salary Payable line, so a
    ''' second call lists the same vouchers again. M_Rb_Ext_All takes every voucher. M_Rb_Ext_Select
    ''' takes only the checked voucher types and gives payroll vouchers a pay-head layout. With
    ''' neither option checked, nothing is added.
    ''' </summary>
    Private Sub Optimise_Code10()

        ' Grid layout used by every branch: cell 0 is the date, 1 the ledger or pay-head name, 2
        ' the voucher type and 3 the voucher number. Cell 4 is the debit side, 5 the credit side,
        ' 6 the party and 7 the narration. Cells 8 to 23 form four cost-category groups of four
        ' cells each: category, centre, debit and credit. In this mode payroll vouchers go through
        ' the ordinary ledger layout; pay heads and Salary Payable are built only in the
        ' selected-types mode.
        If M_Rb_Ext_All.Checked = True Then
            ' The replaced text is stored back into responseFromTallyServer. The field therefore
            ' keeps spaces in place of ChrW(5) after this method returns, and any later reader of
            ' the field sees the changed text, not the text as received.
            Try
                ' ChrW(5) is a control character that XML 1.0 does not allow in a document, so
                ' XmlDocument.Load would throw on it. Replacing it with a space keeps the text
                ' parseable and keeps its length unchanged. If the field is Nothing, the Replace
                ' throws and the error is ignored; the load below then fails and takes the file
                ' path.
                responseFromTallyServer = responseFromTallyServer.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            ' Any exception that escapes the per-part handlers inside the voucher loop lands in
            ' this Catch. It silently ends the run, and rows already added stay in the grid.
            Try
                ' A new XmlDocument is built on each call, so nothing parsed by an earlier call
                ' carries over. The state that outlives the call is the grid rows, the rewritten
                ' response text, the Previous_VoucherType and Previous_VoucherNumber fields, and
                ' Ary_TransWithoutCC_Month if the run ends in the outer Catch before the list is
                ' cleared.
                Dim document As XmlDocument = New XmlDocument()
                Try
                    ' The response is parsed in memory first, since that needs no file.
                    document.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    ' On any parse failure, GetNewXMLFile is given the same text and the document
                    ' is then read from test_Db.XML under pfFolderPath. This second load has no
                    ' handler of its own, so if it fails the outer Catch ends the method with no
                    ' rows added.
                    GetNewXMLFile(responseFromTallyServer)
                    ' This file is read only after the in-memory parse has failed. When that parse
                    ' succeeds, pfFolderPath and test_Db.XML play no part in the result.
                    document.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' Only VOUCHER elements at exactly this absolute path are read. An export with a
                ' different envelope gives an empty list and adds no rows.
                Dim rowsList As XmlNodeList = document.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' When the first voucher's check runs, no row has been added since this value was
                ' taken, so its m is 0 whatever Ary_TransWithoutCC_Month still holds.
                ' Prev_FirstRow only moves forward from here, so rows that were in the grid before
                ' the call never fall inside a blanking range.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Each pass handles one voucher in a fixed order. It judges the previous voucher's
                ' flags, clears them, reads the header fields, adds the first row, then walks
                ' LEDGERENTRIES, ALLLEDGERENTRIES and the inventory allocations. The blanking
                ' needs the previous voucher's rows to still be the last rows of the grid, and the
                ' first-row reuse needs cnt to start at 0 before the first list. Reordering these
                ' steps breaks one or the other.
                For Each row As XmlNode In rowsList
                    ' A failure part-way through the blanking, for example on a grid with fewer
                    ' than 30 columns, is swallowed. Rows already emptied stay empty, the rest
                    ' keep their text, and the current voucher is still read.
                    Try
                        ' Ary_TransWithoutCC_Month still holds the previous voucher's flags at
                        ' this point. Each flag stands for one ALLLEDGERENTRIES line seen in
                        ' Column-Wise mode while Rb_Monthly_CCVouchers was on: "1" means the line
                        ' had no category allocation and "0" means it had one. When no flag is
                        ' "0", all of that voucher's rows, from Prev_FirstRow to the bottom, are
                        ' blanked. An empty list gives m = 0 and changes nothing.
                        If Ary_TransWithoutCC_Month.Contains("0") Then
                        Else
                            ' Blanking counts back from the last row to the voucher's first row,
                            ' inventory rows included. The rows are emptied, not removed, so they
                            ' stay in the grid as empty lines.
                            Dim m As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                            ' Row RowCount - i runs upward from the bottom: i = 1 is the last row
                            ' and i = m is Prev_FirstRow itself. With Prev_FirstRow 10 and
                            ' RowCount 13, m is 3 and rows 12, 11 and 10 are emptied, in that
                            ' order.
                            For i As Integer = 1 To m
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
                                ' Cells 24 to 29 are emptied as well, although nothing in this
                                ' method writes them. Cell 30, the last of the 31 columns set
                                ' below, is left untouched.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(29).Value = ""
                            Next
                        End If
                    Catch ex As Exception

                    End Try
                    ' Each of these locals has an explicit initialiser, so it is reset on every
                    ' pass. In VB a Dim without an initialiser inside a loop keeps its value from
                    ' the previous pass, so dropping an initialiser here would let one voucher's
                    ' header fields leak into the next.
                    Dim vDate As String = ""
                    Dim vType As String = ""
                    Dim vNo As String = ""
                    Dim vPartyName As String = ""
                    Dim vLedgerTransactionId As String = Nothing
                    Dim vDispDate As String = Nothing
                    Dim vCostCategory As String = Nothing
                    Dim vCostCenter As String = Nothing
                    Dim vCostCenterAmount As String = Nothing
                    Dim vLedName As String = Nothing
                    Dim vLedAmount As String = Nothing
                    Dim vCostCategory1 As String = Nothing
                    Dim vCostCategory2 As String = Nothing
                    Dim vCostCategory3 As String = Nothing
                    ' vIsOptional starts as "NO", so a voucher without ISOPTIONAL, or one whose
                    ' earlier reads failed, counts as a regular voucher.
                    Dim vIsOptional As String = "NO"

                    ' The clear must come after the flag check above and before this voucher's
                    ' ledger lines add new flags. That order makes each check see exactly one
                    ' voucher's flags. Moving the clear above the check would mean rows are never
                    ' blanked.
                    Ary_TransWithoutCC_Month.Clear()

                    Try
                        ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and ISOPTIONAL are read in one Try,
                        ' so a missing node stops every read after it. A missing DATE therefore
                        ' also leaves vType empty, and the Attendance test below cannot drop the
                        ' voucher.
                        vDate = row.SelectSingleNode("DATE").InnerText
                        vType = row.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' Vouchers whose type is exactly "Attendance", with case counting, are
                            ' dropped before any row is added. Continue For leaves for the next
                            ' voucher even though it sits inside a Try. The flag list was already
                            ' cleared, so the next voucher's check finds it empty and blanks
                            ' nothing.
                            If vType = "Attendance" Then
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try
                        ' A missing VOUCHERNUMBER leaves vNo empty and also skips the ISOPTIONAL
                        ' read in the same Try. The "(Optional)" prefix is then never applied,
                        ' even to an optional voucher.
                        vNo = row.SelectSingleNode("VOUCHERNUMBER").InnerText
                        vIsOptional = row.SelectSingleNode("ISOPTIONAL").InnerText
                        ' Optional vouchers are kept but marked by prefixing the number: number 12
                        ' shows as "(Optional)12". The comparison ignores case.
                        If LCase(vIsOptional) = LCase("Yes") Then
                            vNo = "(Optional)" & vNo
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' PARTYNAME is optional; without it the party cell stays empty on every
                        ' row of the voucher.
                        vPartyName = row.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' NARRATION is held in vLedgerTransactionId and written to cell 7 of the
                        ' voucher's first row only. Without it the value stays Nothing and the
                        ' cell shows empty.
                        vLedgerTransactionId = row.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' DATE is taken as text in year, month, day order, eight digits long, and
                        ' shown as "DD <name from getMonthName> YYYY". CDate only tries the
                        ' day/month/year pieces as a date. Its result is overwritten at once by
                        ' the display text, and the Catch builds that same text, so a date CDate
                        ' rejects still shows. CDate uses the current culture, so whether it
                        ' accepts the text can differ between machines without changing the
                        ' display.
                        If vDate IsNot Nothing AndAlso vDate.Length >= 8 Then
                            vDispDate = CDate((vDate.Substring(6, 2) & "/" & vDate.Substring(4, 2) & "/" & vDate.Substring(0, 4)))
                            ' Only the first eight characters of DATE are used, so anything after
                            ' them does not show. Characters seven and eight give the day,
                            ' characters five and six go to getMonthName as two-character text
                            ' with any leading zero kept, and characters one to four give the
                            ' year.
                            vDispDate = vDate.Substring(6, 2) & " " & getMonthName(vDate.Substring(4, 2)) & " " & vDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' Same text as the Try path. A DATE shorter than eight characters, or a
                        ' missing DATE, never reaches here and leaves the date empty.
                        vDispDate = vDate.Substring(6, 2) & " " & getMonthName(vDate.Substring(4, 2)) & " " & vDate.Substring(0, 4)
                    End Try
                    Dim f As Integer = M_DGV_DisplayExt.RowCount
                    Try
                        ' Refresh repaints the grid immediately, and it runs before every added
                        ' row in this method. It changes no cell values; only ColumnCount below
                        ' affects what can be written.
                        M_DGV_DisplayExt.Refresh()
                        ' The grid is given 31 columns, indexes 0 to 30, before every Rows.Add so
                        ' that each Cells index used below, up to 29, exists. A failure setting
                        ' ColumnCount is ignored; if the grid then has fewer columns, the Cells
                        ' writes that follow throw.
                        M_DGV_DisplayExt.ColumnCount = 31
                    Catch ex As Exception

                    End Try

                    ' This is the voucher's first row and the only one carrying the narration. The
                    ' first ledger entry found in any of the three lists below writes its name and
                    ' amount into this row instead of adding one.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    ' Every write below addresses the new row as RowCount - 1. That relies on
                    ' Rows.Add leaving the new row last in the grid, which holds while the grid
                    ' shows no placeholder row for user entry at the bottom.
                    M_DGV_DisplayExt.Rows.Add()
                    ' Cell 1 and the amount cells are left empty here for the first entry to fill.
                    ' A voucher with no entry in any of the three lists therefore keeps a row
                    ' showing only date, type, number, party and narration.
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = vLedgerTransactionId

                    ' LEDGERENTRIES lines are listed without cost-centre detail; only the
                    ' ALLLEDGERENTRIES lines below read allocations.
                    Dim rowsList_ledger As XmlNodeList = row.SelectNodes("LEDGERENTRIES.LIST")
                    ' cnt counts entries across LEDGERENTRIES, ALLLEDGERENTRIES and the inventory
                    ' accounting allocations together. Only the voucher's very first entry
                    ' therefore reuses the row above, and every later entry from any list adds a
                    ' row. Resetting cnt between the lists would overwrite the first row's ledger.
                    Dim cnt As Integer = 0
                    ' Only LEDGERENTRIES.LIST elements that are direct children of this VOUCHER
                    ' are matched. The relative path does not reach copies nested deeper, such as
                    ' those inside inventory entries.
                    For Each row_ledger As XmlNode In rowsList_ledger
                        If cnt = 0 Then
                            Dim vLedgerName As String = ""
                            Dim vAmountValue As String = ""
                            Try
                                ' LEDGERNAME and AMOUNT are read together, so a missing LEDGERNAME
                                ' leaves both at "". The row then shows no name and an empty
                                ' credit cell.
                                vLedgerName = row_ledger.SelectSingleNode("LEDGERNAME").InnerText
                                ' When LEDGERNAME exists but AMOUNT is missing, the name is shown
                                ' and vAmountValue stays "". That text has neither "-" nor "=", so
                                ' it goes to cell 5 as empty text and the row shows no amount.
                                vAmountValue = row_ledger.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = vLedgerName
                            ' The sign decides the column. AMOUNT text containing "-" goes to cell
                            ' 4 with every hyphen removed; any other text goes to cell 5 as it is,
                            ' for example "-1500.00" gives 1500.00 in cell 4. The test looks at
                            ' the whole text, so a hyphen before an "=" also sends the value to
                            ' cell 4. Cells 4 and 5 hold this text, not parsed numbers.
                            If vAmountValue.Contains("-") Then
                                If vAmountValue.Contains("=") Then
                                    ' For text with "=", only the piece after the first "=" is
                                    ' kept, and the "-₹ " marker is stripped from it. "x = -₹
                                    ' 7500.00" gives " 7500.00" in cell 4, with the leading space
                                    ' kept. Text with a second "=" keeps only the piece between
                                    ' the first two.
                                    Dim arAmount() = vAmountValue.Split("=")
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = vAmountValue.Replace("-", "")
                                End If
                            Else
                                If vAmountValue.Contains("=") Then
                                    ' On the credit side the marker stripped is " ₹ ", with a
                                    ' space before it. "x = ₹ 50.00" gives "50.00" in cell 5.
                                    Dim arAmount() = vAmountValue.Split("=")
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = vAmountValue
                                End If
                            End If
                        Else
                            Try
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try
                            ' Rows are only ever appended at the bottom, so a voucher's rows stay
                            ' contiguous from Prev_FirstRow to the end of the grid. The blanking
                            ' check at the start of the next voucher depends on that.
                            M_DGV_DisplayExt.Rows.Add()
                            ' Later entries repeat date, type, number and party so that each row
                            ' can be read on its own; the narration is left on the first row only.
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                            Dim vLName As String = ""
                            Dim vAmntValue As String = ""
                            Try
                                vLName = row_ledger.SelectSingleNode("LEDGERNAME").InnerText
                                vAmntValue = row_ledger.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = vLName
                            If vAmntValue.Contains("-") Then
                                If vAmntValue.Contains("=") Then
                                    Dim arAmount() = vAmntValue.Split("=")
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = vAmntValue.Replace("-", "")
                                End If
                            Else
                                If vAmntValue.Contains("=") Then
                                    Dim arAmount() = vAmntValue.Split("=")
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                Else
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = vAmntValue
                                End If
                            End If
                        End If
                        ' cnt goes up even when both reads failed. An entry with neither
                        ' LEDGERNAME nor AMOUNT still uses up the first row, or adds a row with no
                        ' ledger name, and later entries never go back to fill it.
                        cnt = cnt + 1
                    Next

                    Try
                        ' Any exception in this list abandons the voucher's remaining
                        ' ALLLEDGERENTRIES lines. Examples are a Column-Wise category without
                        ' CATEGORY, or a centre without NAME or AMOUNT. Rows already added stay,
                        ' and the inventory allocations below are still read with cnt as it then
                        ' stands.
                        Dim rowsList_Allledger As XmlNodeList = row.SelectNodes("ALLLEDGERENTRIES.LIST")
                        For Each row_Allledger As XmlNode In rowsList_Allledger
                            ' In this branch the ledger line fills the voucher's first row, and
                            ' its cost centres start on that same row. The Else branch adds a new
                            ' row first and is otherwise the same, so the two must be changed
                            ' together.
                            If cnt = 0 Then
                                Dim vLedgerName As String = ""
                                Dim vAmountValue As String = ""
                                Try
                                    vLedgerName = row_Allledger.SelectSingleNode("LEDGERNAME").InnerText
                                    vAmountValue = row_Allledger.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                ' This writes into the voucher's first row only when LEDGERENTRIES
                                ' gave no entry. The narration written when the row was added
                                ' stays beside this ledger line.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = vLedgerName
                                If vAmountValue.Contains("-") Then
                                    If vAmountValue.Contains("=") Then
                                        Dim arAmount() = vAmountValue.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = vAmountValue.Replace("-", "")
                                    End If
                                Else
                                    If vAmountValue.Contains("=") Then
                                        Dim arAmount() = vAmountValue.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = vAmountValue
                                    End If
                                End If
                                Dim vTransType As String = Nothing
                                Try
                                    vTransType = row_Allledger.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception

                                End Try
                                ' Cost-centre detail is added only with M_Chk_CostCentre1 checked.
                                ' DB_DisplayResults chooses the layout: "Row-Wise" puts each
                                ' category in its own cell group side by side, and "Column-Wise"
                                ' stacks every allocation in cells 8 to 11. Any other value adds
                                ' no detail.
                                If M_Chk_CostCentre1.Checked = True Then
                                    If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then
                                        ' Row-Wise mode never adds flags to
                                        ' Ary_TransWithoutCC_Month, and nor does a run with
                                        ' M_Chk_CostCentre1 unchecked. In those cases the check at
                                        ' the next voucher finds an empty list, m is 0, and no
                                        ' voucher is blanked as a whole.
                                        Dim row_cost_centre As XmlNodeList = row_Allledger.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim m As Integer = 0
                                        ' Only CATEGORYALLOCATIONS children of the ledger line are
                                        ' counted and read. Centre allocations that sit directly
                                        ' under the ledger line, outside any category, are not
                                        ' shown in either layout.
                                        m = row_cost_centre.Count

                                        ' In Row-Wise mode, a ledger line with no category
                                        ' allocation has cells 0 to 29 of its row emptied. That
                                        ' removes the date, ledger name and amount just written,
                                        ' and here also the voucher's narration, leaving only a
                                        ' blank line.
                                        If m = 0 Then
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
                                            ' The emptied row stays in the grid, and cnt is past 0
                                            ' once this line is counted. Later ledger lines and
                                            ' inventory allocations of the voucher therefore
                                            ' append rows below it rather than reuse it.
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(29).Value = ""
                                        Else
                                            ' Each category allocation fills one four-cell group,
                                            ' chosen by where its CATEGORY stands in Ary_ListOfCC.
                                            ' Position 0 uses cells 8 to 11, position 1 uses 12 to
                                            ' 15, position 2 uses 16 to 19 and position 3 uses 20
                                            ' to 23. A category that is none of the first four
                                            ' entries is not shown. Within a category, the first
                                            ' centre uses the current row and each further centre
                                            ' adds a row.
                                            Dim j As Integer = 0
                                            ' k is reset for each category and counts the centres
                                            ' written for it. n lives for this one ledger line,
                                            ' starts at 0, and carries across the line's
                                            ' categories, so the first category always takes the n
                                            ' ≤ 1 path.
                                            Dim k As Integer = 0
                                            Dim n As Integer = 0
                                            ' Categories are visited in export order, not in
                                            ' Ary_ListOfCC order. A line whose first category
                                            ' matches vCC2 still fills cells 16 to 19, and a later
                                            ' vCC0 category is placed beside it through the offset
                                            ' n.
                                            For Each row1 As XmlNode In row_cost_centre
                                                vCostCategory = ""
                                                vCostCenter = ""
                                                vCostCenterAmount = ""
                                                k = 0
                                                ' vCC0 to vCC3 stay Nothing for positions the list
                                                ' lacks. In VB a Nothing string compares equal to
                                                ' "", so when Ary_ListOfCC is empty a category whose
                                                ' CATEGORY text is empty matches vCC0 and is written
                                                ' to cells 8 to 11.
                                                Dim vCC0 As String = Nothing
                                                Dim vCC1 As String = Nothing
                                                Dim vCC2 As String = Nothing
                                                Dim vCC3 As String = Nothing
                                                Try
                                                    ' When Ary_ListOfCC has fewer than four entries,
                                                    ' Item throws for the missing positions and they
                                                    ' stay Nothing.
                                                    vCC0 = Ary_ListOfCC.Item(0)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    vCC1 = Ary_ListOfCC.Item(1)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    vCC2 = Ary_ListOfCC.Item(2)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    vCC3 = Ary_ListOfCC.Item(3)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' n is an offset counted back from the end of the
                                                    ' grid. Categories after the first write to row
                                                    ' RowCount - n, but only while n is above 1. With n
                                                    ' of 0 or 1 they write to the last row, as the
                                                    ' first category did. Each Rows.Add inside the
                                                    ' centre loop moves RowCount on by one, so with a
                                                    ' fixed n the centres of one category fall on
                                                    ' successive rows.
                                                    If n > 1 Then
                                                        ' A category allocation without CATEGORY throws
                                                        ' here, and the Catch below skips it with k still 0.
                                                        vCostCategory = row1.SelectSingleNode("CATEGORY").InnerText
                                                        ' A centre without NAME or AMOUNT throws inside this
                                                        ' Try. The remaining centres of the category are
                                                        ' skipped, k keeps the count written before the
                                                        ' failure, and the next category of the line is
                                                        ' still read.
                                                        Try
                                                            ' The comparisons run from vCC0 to vCC3 and the
                                                            ' first match wins. If Ary_ListOfCC holds the same
                                                            ' name at two positions, that category always goes
                                                            ' to the earlier position's cell group.
                                                            If vCostCategory = vCC0 Then
                                                                ' A category with no COSTCENTREALLOCATIONS writes
                                                                ' nothing and leaves k at 0. n is then left
                                                                ' unchanged, so the next category is placed as if
                                                                ' this one had not been there.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    ' The first centre of each category never adds a
                                                                    ' row. It goes to a row that already exists, the one
                                                                    ' the offset n points back to.
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        ' Each further centre appends a row at the bottom.
                                                                        ' Because a = n stays fixed for the whole category,
                                                                        ' RowCount - a moves down by one with each Add.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' When the category starts, n equals RowCount minus
                                                                    ' the ledger line's row R, and each centre after the
                                                                    ' first appends a row before writing. The i-th
                                                                    ' centre of this category, counting from 0,
                                                                    ' therefore lands on row R + i, beside the i-th
                                                                    ' centre of every earlier category on the line.
                                                                    Dim a As Integer = 0
                                                                    a = n
                                                                    ' Take a first category with three centres on rows
                                                                    ' R, R+1 and R+2, leaving n = 3. The second
                                                                    ' category's first centre adds no row and writes to
                                                                    ' RowCount - 3, which is row R. Its second centre
                                                                    ' adds a row and writes to R+1. This places the
                                                                    ' second category beside the first in the next cell
                                                                    ' group.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(8).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(9).Value = vCostCenter
                                                                    ' Centre amounts follow the same sign rule as ledger
                                                                    ' amounts, but inside this category's group. Text
                                                                    ' with "-" goes to cell 10 with its hyphens removed,
                                                                    ' and other text goes to cell 11.
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(11).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    ' k counts only centres actually written. When a
                                                                    ' later centre throws, k still reflects the rows
                                                                    ' this category used, which keeps the n update after
                                                                    ' the category consistent with the grid.
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC1 Then
                                                                ' Example: the ledger line is on row R and a vCC0
                                                                ' category put two centres on R and R+1, so n is 2
                                                                ' and RowCount is R+2. A vCC1 category's first
                                                                ' centre then writes cells 12 to 15 of RowCount - 2,
                                                                ' which is row R.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim a As Integer = 0
                                                                    a = n
                                                                    ' In the second group, cells 12 and 13 take the
                                                                    ' category and centre name, and cells 14 and 15 take
                                                                    ' the debit or credit amount text.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(12).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(13).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(14).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(14).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(15).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(15).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC2 Then
                                                                ' Example: a one-centre vCC0 category leaves n at 1,
                                                                ' and a two-centre vCC1 category then fills rows R
                                                                ' and R+1 and leaves n at 2. A vCC2 category with
                                                                ' one centre now writes cells 16 to 19 of row R and
                                                                ' adds no row.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim a As Integer = 0
                                                                    a = n
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(16).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(17).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(18).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(18).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(19).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(19).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC3 Then
                                                                ' Cells 20 to 23 are the last group. A fifth or
                                                                ' later entry in Ary_ListOfCC is never read, so
                                                                ' categories matching only such an entry reach none
                                                                ' of these branches and leave k at 0.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim a As Integer = 0
                                                                    a = n
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(20).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(21).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(22).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(22).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(23).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(23).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Else
                                                        ' While n is 1 or less, every centre is written to
                                                        ' the last row, which each Rows.Add keeps moving
                                                        ' down.
                                                        vCostCategory = row1.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            ' With n at 0 this is the line's first matched
                                                            ' category. With n at 1 the line so far uses only
                                                            ' its own row R. In both cases the last row is R
                                                            ' when the category starts, so writing to RowCount -
                                                            ' 1 gives the same placement as the offset rule.
                                                            If vCostCategory = vCC0 Then
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        ' Rows appended for cost centres get only their
                                                                        ' category cells. Date, type, number and ledger name
                                                                        ' stay on the ledger line's row R.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC1 Then
                                                                ' A vCC1 category reaches this branch either as the
                                                                ' line's first matched category, with n at 0, or
                                                                ' after earlier categories that used just one row in
                                                                ' total, with n at 1.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    ' Example: n is 1 and row R already holds a
                                                                    ' one-centre vCC0 category in cells 8 to 11. A vCC1
                                                                    ' category with two centres writes cells 12 to 15 of
                                                                    ' R, then appends row R+1 for its second centre.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC2 Then
                                                                ' A vCC2 category reached with n at 0 starts on row
                                                                ' R even though cells 8 to 15 of that row stay
                                                                ' empty. The cell group comes from the category
                                                                ' name, not from how many categories came before it.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC3 Then
                                                                ' A line whose only category matches vCC3 shows it
                                                                ' in cells 20 to 23 of its own row R, with the three
                                                                ' groups before it left empty.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = vCostCenterAmount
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
                                                ' n is updated after each category. If n is 0 it
                                                ' takes the category's centre count k; otherwise it
                                                ' becomes n + k - 1. For example, a first category
                                                ' with 3 centres leaves n = 3, and a second with 2
                                                ' centres then gives n = 3 + 2 - 1 = 4. A category
                                                ' that matched no list entry has k = 0 and leaves n
                                                ' as it was.
                                                If n = 0 Then
                                                    ' After the line's first matched category, its k
                                                    ' centres occupy rows R to R + k - 1, so n = k
                                                    ' equals RowCount - R.
                                                    n = k
                                                ElseIf k > 0 Then
                                                    ' The category's first centre reused an existing row
                                                    ' and the other k - 1 were appended, so n + k - 1
                                                    ' keeps n equal to RowCount - R. Example: vCC0 with
                                                    ' 2 centres gives n = 2, and a vCC2 category with 4
                                                    ' centres then gives 2 + 4 - 1 = 5, with RowCount at
                                                    ' R + 5.
                                                    n = n + k - 1
                                                End If
                                                j = j + 4
                                            Next
                                        End If
                                    ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                                        ' Column-Wise mode writes every allocation of the line,
                                        ' across all its categories, into cells 8 to 11. k is not
                                        ' reset per category, so only the first allocation shares
                                        ' the ledger line's row. Every later one adds a row that
                                        ' holds only those four cells.
                                        Dim rowsList_category_cost_centre As XmlNodeList = row_Allledger.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim s As Integer = 0
                                        s = rowsList_category_cost_centre.Count

                                        ' With Rb_Monthly_CCVouchers on, each ALLLEDGERENTRIES
                                        ' line leaves one flag saying whether it had any category
                                        ' allocation. The check at the start of the next voucher
                                        ' reads these flags.
                                        If Rb_Monthly_CCVouchers.Checked = True Then
                                            ' Each ALLLEDGERENTRIES line that reaches this point
                                            ' leaves exactly one flag. Three lines, two without
                                            ' categories, leave "1", "1", "0"; the list contains
                                            ' "0", so the voucher is kept. Only a list made up
                                            ' entirely of "1" triggers the blanking.
                                            If s = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        Dim k As Integer = 0

                                        ' Column-Wise makes no comparison with vCC0 to vCC3. Every
                                        ' category of the line is shown in cells 8 to 11,
                                        ' including one that Ary_ListOfCC does not list at all.
                                        For Each row_mainCat As XmlNode In rowsList_category_cost_centre
                                            vCostCategory = ""
                                            vCostCenter = ""
                                            vCostCenterAmount = ""

                                            ' A category without CATEGORY, or a centre below
                                            ' without NAME or AMOUNT, throws here. Nothing closer
                                            ' catches it than the Try around the ALLLEDGERENTRIES
                                            ' loop, so the voucher's remaining ledger lines are
                                            ' skipped.
                                            vCostCategory = row_mainCat.SelectSingleNode("CATEGORY").InnerText
                                            Dim rowsList_ledger_cost_centre As XmlNodeList = row_mainCat.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                            For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                ' A line with s = 0 keeps its row exactly as
                                                ' written. Unlike Row-Wise, Column-Wise never
                                                ' empties a single line for lacking categories.
                                                ' Removing such vouchers is left entirely to the
                                                ' flag check.
                                                If k = 0 Then
                                                Else
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If
                                                ' Each allocation row repeats its category in cell
                                                ' 8. A category with two centres followed by one
                                                ' with a single centre fills rows R, R+1 and R+2,
                                                ' with the first category's name on two of them.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = vCostCategory
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = vCostCenter
                                                If vCostCenterAmount.Contains("-") Then
                                                    If vCostCenterAmount.Contains("=") Then
                                                        Dim arAmount() = vCostCenterAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If vCostCenterAmount.Contains("=") Then
                                                        Dim arAmount() = vCostCenterAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = vCostCenterAmount
                                                    End If
                                                End If

                                                k = k + 1
                                            Next
                                            ' These are set once per category allocation. After
                                            ' the run they hold the type and number, including any
                                            ' "(Optional)" prefix, of the last voucher with an
                                            ' allocation in Column-Wise mode.
                                            Previous_VoucherType = vType 'Vch Type
                                            Previous_VoucherNumber = vNo    'Vch Num

                                        Next
                                    End If
                                End If
                            Else
                                ' Every ALLLEDGERENTRIES line after the voucher's first entry gets
                                ' its own row, without the narration. Its cost centres are then
                                ' handled as in the branch above, starting on this new row.
                                Try
                                    ' This Else is taken for every ALLLEDGERENTRIES line once any
                                    ' earlier entry of the voucher, from either ledger list, has
                                    ' been placed.
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try
                                ' The row added here becomes this line's row R for the cost-centre
                                ' offsets below. It sits at the bottom, directly after the
                                ' voucher's earlier rows.
                                M_DGV_DisplayExt.Rows.Add()
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                                Dim v1LedgerName As String = ""
                                Dim v1AmountValue As String = ""
                                Try
                                    ' A missing LEDGERNAME leaves both name and amount "" even
                                    ' when AMOUNT exists, because both are read in one Try. The
                                    ' line then shows an empty ledger cell and an empty credit
                                    ' cell.
                                    v1LedgerName = row_Allledger.SelectSingleNode("LEDGERNAME").InnerText
                                    v1AmountValue = row_Allledger.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = v1LedgerName

                                If v1AmountValue.Contains("-") Then

                                    If v1AmountValue.Contains("=") Then
                                        Dim arAmount() = v1AmountValue.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = v1AmountValue.Replace("-", "")
                                    End If
                                Else
                                    If v1AmountValue.Contains("=") Then
                                        Dim arAmount() = v1AmountValue.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = v1AmountValue
                                    End If
                                End If

                                Dim vTrans1Type As String = Nothing
                                Try
                                    vTrans1Type = row_Allledger.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                Catch ex As Exception
                                End Try

                                If M_Chk_CostCentre1.Checked = True Then
                                    If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then
                                        Dim row_cost_centre As XmlNodeList = row_Allledger.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim m As Integer = 0
                                        m = row_cost_centre.Count

                                        ' Here the blanking empties the row just added for this
                                        ' line, reducing the line to an empty row.
                                        If m = 0 Then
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
                                            ' j, k and n are declared afresh for each ledger line.
                                            ' n therefore counts only from this line's row R, and
                                            ' this line's categories never write into rows of
                                            ' earlier lines.
                                            Dim j As Integer = 0
                                            Dim k As Integer = 0
                                            Dim n As Integer = 0
                                            ' Same category-to-cell-group mapping and offset rule
                                            ' as in the branch above; keep the two in step.
                                            For Each row1 As XmlNode In row_cost_centre
                                                vCostCategory = ""
                                                vCostCenter = ""
                                                vCostCenterAmount = ""
                                                k = 0
                                                Dim vCC0 As String = Nothing
                                                Dim vCC1 As String = Nothing
                                                Dim vCC2 As String = Nothing
                                                Dim vCC3 As String = Nothing
                                                Try
                                                    vCC0 = Ary_ListOfCC.Item(0)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    vCC1 = Ary_ListOfCC.Item(1)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    vCC2 = Ary_ListOfCC.Item(2)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    vCC3 = Ary_ListOfCC.Item(3)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    ' Here R is the row added for this line at the start
                                                    ' of the Else. RowCount - n points back at that row
                                                    ' and never reaches a row belonging to an earlier
                                                    ' line of the voucher.
                                                    If n > 1 Then
                                                        vCostCategory = row1.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            If vCostCategory = vCC0 Then
                                                                ' A vCC0 category that follows another category is
                                                                ' written beside it. For example, after a vCC2
                                                                ' category with centres on R and R+1, n is 2 and
                                                                ' this category's first centre fills cells 8 to 11
                                                                ' of row R.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim a As Integer = 0
                                                                    a = n
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(8).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(9).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(11).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC1 Then
                                                                ' The vCC1 group is placed the same way. With n at 3
                                                                ' and RowCount at R+3, the first centre lands on R
                                                                ' and a second centre appends a row and lands on
                                                                ' R+1.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim a As Integer = 0
                                                                    a = n
                                                                    ' Cells 12 and 13 of the row RowCount - a receive
                                                                    ' the category and centre name for this later ledger
                                                                    ' line.
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(12).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(13).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(14).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(14).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(15).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(15).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC2 Then
                                                                ' The third group follows the same offset. A vCC2
                                                                ' category after categories spanning three rows
                                                                ' starts on R and writes cells 16 to 19.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim a As Integer = 0
                                                                    a = n
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(16).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(17).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(18).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(18).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(19).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(19).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC3 Then
                                                                ' For a later ledger line, a vCC3 category after
                                                                ' others again starts on that line's row R, in cells
                                                                ' 20 to 23.
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    Dim a As Integer = 0
                                                                    a = n
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(20).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(21).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(22).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(22).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(23).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(23).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            End If
                                                        Catch ex As Exception
                                                        End Try
                                                    Else
                                                        ' n of 0 or 1 means only this line's row R has been
                                                        ' used so far, so the last row is R and writing to
                                                        ' RowCount - 1 starts the category there.
                                                        vCostCategory = row1.SelectSingleNode("CATEGORY").InnerText
                                                        Try
                                                            If vCostCategory = vCC0 Then
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        ' Each appended row holds only cost-category cells.
                                                                        ' The ledger name, date, type and number of this
                                                                        ' line appear once, on row R.
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC1 Then
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC2 Then
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = vCostCenterAmount
                                                                        End If
                                                                    End If
                                                                    k = k + 1
                                                                Next
                                                            ElseIf vCostCategory = vCC3 Then
                                                                Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                    vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                    vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                    If k = 0 Then
                                                                        '    'if code added for add row while k = 0
                                                                    Else
                                                                        M_DGV_DisplayExt.Rows.Add()
                                                                    End If
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = vCostCategory
                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = vCostCenter
                                                                    If vCostCenterAmount.Contains("-") Then
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = arAmount(1).Replace("-₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = vCostCenterAmount.Replace("-", "")
                                                                        End If
                                                                    Else
                                                                        If vCostCenterAmount.Contains("=") Then
                                                                            Dim arAmount() = vCostCenterAmount.Split("=")
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = arAmount(1).Replace(" ₹ ", "")
                                                                        Else
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = vCostCenterAmount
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
                                                ' Same n update as above: n becomes k after a first
                                                ' category and n + k - 1 after later ones.
                                                If n = 0 Then
                                                    n = k
                                                ElseIf k > 0 Then
                                                    ' Example for a later line: vCC1 with 3 centres
                                                    ' gives n = 3, and a following vCC3 with 2 centres
                                                    ' gives 3 + 2 - 1 = 4, matching the four rows from R
                                                    ' to the bottom.
                                                    n = n + k - 1
                                                End If
                                                j = j + 4
                                            Next
                                        End If
                                    ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                                        ' The same flag rule applies here as in the first-row
                                        ' branch. Every ALLLEDGERENTRIES line of the voucher,
                                        ' first or later, adds exactly one flag when
                                        ' Rb_Monthly_CCVouchers is on.
                                        Dim rowsList_category_cost_centre As XmlNodeList = row_Allledger.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim s As Integer = 0
                                        s = rowsList_category_cost_centre.Count

                                        If Rb_Monthly_CCVouchers.Checked = True Then
                                            If s = 0 Then
                                                Ary_TransWithoutCC_Month.Add("1")
                                            Else
                                                Ary_TransWithoutCC_Month.Add("0")
                                            End If
                                        End If

                                        Dim k As Integer = 0

                                        ' As above, k runs across all categories of the line, so
                                        ' only the first allocation reuses this line's row.
                                        For Each row_mainCat As XmlNode In rowsList_category_cost_centre
                                            vCostCategory = ""
                                            vCostCenter = ""
                                            vCostCenterAmount = ""

                                            vCostCategory = row_mainCat.SelectSingleNode("CATEGORY").InnerText
                                            Dim rowsList_ledger_cost_centre As XmlNodeList = row_mainCat.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                            For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                If k = 0 Then
                                                Else
                                                    M_DGV_DisplayExt.Rows.Add()
                                                End If
                                                ' The first allocation of this later line reuses the
                                                ' row added at the start of the Else. Each further
                                                ' allocation appends a row that carries only cells 8
                                                ' to 11.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = vCostCategory
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = vCostCenter
                                                If vCostCenterAmount.Contains("-") Then
                                                    If vCostCenterAmount.Contains("=") Then
                                                        Dim arAmount() = vCostCenterAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If vCostCenterAmount.Contains("=") Then
                                                        Dim arAmount() = vCostCenterAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = vCostCenterAmount
                                                    End If
                                                End If

                                                k = k + 1
                                            Next
                                            Previous_VoucherType = vType 'Vch Type
                                            Previous_VoucherNumber = vNo    'Vch Num

                                        Next
                                    End If
                                End If
                            End If
                            ' The shared cnt keeps a voucher that has both ledger lists at a
                            ' single row added without its own Rows.Add.
                            cnt = cnt + 1
                        Next
                    Catch ex As Exception
                    End Try
                    Try
                        ' Ledger postings nested under inventory entries are listed as ledger rows
                        ' with the same amount rule and no cost-centre detail. They fill the
                        ' voucher's first row only when the voucher had no ledger entries at all.
                        Dim row_cost_centre As XmlNodeList = row.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                        ' Only ACCOUNTINGALLOCATIONS inside ALLINVENTORYENTRIES are read. The
                        ' inventory entries' own content is not shown, and these allocations get
                        ' no cost-centre detail.
                        For Each row_Allinventory As XmlNode In row_cost_centre
                            If cnt = 0 Then
                                Dim vLedgerName As String = ""
                                Dim vAmountValue As String = ""
                                Try
                                    ' Name and amount are read together. An allocation without
                                    ' LEDGERNAME leaves both empty but still takes the first row,
                                    ' so later allocations append rows rather than reuse it.
                                    vLedgerName = row_Allinventory.SelectSingleNode("LEDGERNAME").InnerText
                                    vAmountValue = row_Allinventory.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                ' Reached only when no ledger entry came before, so this
                                ' allocation takes the voucher's first row.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = vLedgerName
                                ' The usual sign rule applies. Text with "-" goes to cell 4, and
                                ' other text goes to cell 5, with the "=" form reduced to the
                                ' piece after the first "=".
                                If vAmountValue.Contains("-") Then
                                    If vAmountValue.Contains("=") Then
                                        Dim arAmount() = vAmountValue.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = vAmountValue.Replace("-", "")
                                    End If
                                Else
                                    If vAmountValue.Contains("=") Then
                                        Dim arAmount() = vAmountValue.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = vAmountValue
                                    End If
                                End If
                            Else
                                ' Later inventory allocations get their own rows, as later ledger
                                ' lines do.
                                Try
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try
                                ' An appended allocation row carries date, type, number and party
                                ' like a later ledger row. Its narration and cost-centre cells
                                ' stay empty.
                                M_DGV_DisplayExt.Rows.Add()
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                                Dim v2LedgerName As String = ""
                                Dim v2AmountValue As String = ""
                                Try
                                    v2LedgerName = row_Allinventory.SelectSingleNode("LEDGERNAME").InnerText
                                    v2AmountValue = row_Allinventory.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = v2LedgerName
                                If v2AmountValue.Contains("-") Then
                                    If v2AmountValue.Contains("=") Then
                                        Dim arAmount() = v2AmountValue.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = v2AmountValue.Replace("-", "")
                                    End If
                                Else
                                    If v2AmountValue.Contains("=") Then
                                        Dim arAmount() = v2AmountValue.Split("=")
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                    Else
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = v2AmountValue
                                    End If
                                End If
                            End If
                            ' cnt is shared with the ledger lists, so after this loop it equals
                            ' the number of entries the voucher placed across all three lists.
                            cnt = cnt + 1
                        Next
                    Catch ex As Exception
                    End Try
                Next
                ' The last voucher has no following voucher to run the check above, so it is
                ' checked here.
                If Not Ary_TransWithoutCC_Month.Contains("0") Then
                    ' Prev_FirstRow here is the last voucher's first row. With Prev_FirstRow 40
                    ' and RowCount 43, rows 42, 41 and 40 are emptied when every flag is "1". An
                    ' empty flag list gives a count of 0.
                    For i As Integer = 1 To If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                        ' Cells 0 to 29 are emptied, the same range the per-voucher check clears
                        ' cell by cell.
                        For c As Integer = 0 To 29
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(c).Value = ""
                        Next
                    Next
                End If
                ' The flags are cleared once the run completes, so the first voucher of the next
                ' call does not inherit them. A run that ends in the Catch below skips this line
                ' and leaves them in place.
                Ary_TransWithoutCC_Month.Clear()
            Catch ex As Exception
            End Try
        ElseIf M_Rb_Ext_Select.Checked = True Then
            ' Same parsing and fallback file as in the all-vouchers branch. Only vouchers whose
            ' type is checked are shown, and payroll vouchers get a pay-head layout.
            Try
                responseFromTallyServer = responseFromTallyServer.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim document As XmlDocument = New XmlDocument()
                Try
                    document.Load(New StringReader(responseFromTallyServer))
                Catch ex As Exception
                    GetNewXMLFile(responseFromTallyServer)
                    document.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim rowsList As XmlNodeList = document.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' In this branch Prev_FirstRow is also moved for vouchers that the type filter
                ' skips. A skipped voucher leaves Prev_FirstRow equal to RowCount and its flag
                ' list empty, so the next check blanks nothing.
                Dim Prev_FirstRow As Integer = M_DGV_DisplayExt.RowCount
                ' Each voucher goes through the same steps as in the all-vouchers branch. The type
                ' filter decides, after the header fields are read, whether any row is added for
                ' it at all.
                For Each row As XmlNode In rowsList
                    Try
                        ' Same flag check as in the all-vouchers branch; it must stay before the
                        ' Clear that follows.
                        If Ary_TransWithoutCC_Month.Contains("0") Then
                        Else
                            ' Example: a shown voucher that started at row 20 and added three rows
                            ' leaves RowCount at 23, so m is 3 and rows 22 to 20 are emptied when
                            ' its flags allow.
                            Dim m As Integer = If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                            For i As Integer = 1 To m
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
                    Dim vDate As String = ""
                    Dim vType As String = ""
                    Dim vNo As String = ""
                    Dim vPartyName As String = ""
                    Dim vLedgerTransactionId As String = Nothing
                    Dim vDispDate As String = Nothing
                    Dim vCostCategory As String = Nothing
                    Dim vCostCenter As String = Nothing
                    Dim vCostCenterAmount As String = Nothing
                    Dim vLedName As String = Nothing
                    Dim vLedAmount As String = Nothing
                    Dim vCostCategory1 As String = Nothing
                    Dim vCostCategory2 As String = Nothing
                    Dim vCostCategory3 As String = Nothing
                    Dim vIsOptional As String = "NO"

                    ' Cleared before this voucher adds flags, as in the all-vouchers branch.
                    Ary_TransWithoutCC_Month.Clear()

                    Try
                        ' Header fields are read before the filter. A missing DATE leaves vType
                        ' empty, and an empty vType equals no checked item's text unless that text
                        ' is itself empty.
                        vDate = row.SelectSingleNode("DATE").InnerText
                        vType = row.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' Attendance vouchers are dropped here as well, before the type filter
                            ' is applied.
                            If vType = "Attendance" Then
                                ' Continue For here continues the outer voucher loop. The h loop
                                ' over checked items has not started yet, so it is not the loop
                                ' being continued.
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try
                        vNo = row.SelectSingleNode("VOUCHERNUMBER").InnerText
                        vIsOptional = row.SelectSingleNode("ISOPTIONAL").InnerText
                        If LCase(vIsOptional) = LCase("Yes") Then
                            vNo = "(Optional)" & vNo
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        vPartyName = row.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        vLedgerTransactionId = row.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' A DATE shorter than eight characters, or a missing DATE, leaves the
                        ' date empty here too.
                        If vDate IsNot Nothing AndAlso vDate.Length >= 8 Then
                            vDispDate = CDate((vDate.Substring(6, 2) & "/" & vDate.Substring(4, 2) & "/" & vDate.Substring(0, 4)))
                            vDispDate = vDate.Substring(6, 2) & " " & getMonthName(vDate.Substring(4, 2)) & " " & vDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        vDispDate = vDate.Substring(6, 2) & " " & getMonthName(vDate.Substring(4, 2)) & " " & vDate.Substring(0, 4)
                    End Try
                    ' Each checked item is tried in turn. With nothing checked, x is -1 and the
                    ' voucher adds no rows.
                    Prev_FirstRow = M_DGV_DisplayExt.RowCount
                    Dim x As Integer = M_Chk_Ext_VchType.CheckedItems.Count - 1
                    ' After a non-payroll match the loop goes on to the remaining items; only the
                    ' payroll branch leaves with Exit For. The payroll test does not use the h-th
                    ' item, so with any item checked it is met at h = 0.
                    For h As Integer = 0 To x
                        ' A non-payroll voucher is shown when its type equals a checked item,
                        ' ignoring case, and SelectedVoucher2 contains that item's text. Payroll
                        ' vouchers never take this branch.
                        If SelectedVoucher2.Contains(M_Chk_Ext_VchType.CheckedItems(h).ToString()) And LCase(vType) = LCase(M_Chk_Ext_VchType.CheckedItems(h).ToString()) And LCase(vType) <> LCase("payroll") Then
                            ' Each match applies the 31 columns again before the voucher's first
                            ' row is added, as the all-vouchers branch does.
                            Try
                                M_DGV_DisplayExt.Refresh()
                                M_DGV_DisplayExt.ColumnCount = 31
                            Catch ex As Exception

                            End Try

                            ' From here to the inventory allocations the layout repeats the
                            ' all-vouchers branch and should be kept in step with it.
                            M_DGV_DisplayExt.Rows.Add()
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = vLedgerTransactionId

                            Dim rowsList_ledger As XmlNodeList = row.SelectNodes("LEDGERENTRIES.LIST")
                            ' cnt is declared inside the matching branch, so it starts at 0 for
                            ' each shown voucher.
                            Dim cnt As Integer = 0
                            ' cnt drives the same first-row reuse as before. The first
                            ' LEDGERENTRIES line fills the row added above, and each later line
                            ' appends a row.
                            For Each row_ledger As XmlNode In rowsList_ledger
                                If cnt = 0 Then
                                    Dim vLedgerName As String = ""
                                    Dim vAmountValue As String = ""
                                    Try
                                        vLedgerName = row_ledger.SelectSingleNode("LEDGERNAME").InnerText
                                        vAmountValue = row_ledger.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = vLedgerName
                                    ' Same sign rule as elsewhere: text with "-" goes to cell 4
                                    ' without the sign, other text to cell 5.
                                    If vAmountValue.Contains("-") Then
                                        If vAmountValue.Contains("=") Then
                                            Dim arAmount() = vAmountValue.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = vAmountValue.Replace("-", "")
                                        End If
                                    Else
                                        If vAmountValue.Contains("=") Then
                                            Dim arAmount() = vAmountValue.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = vAmountValue
                                        End If
                                    End If
                                Else
                                    Try
                                        M_DGV_DisplayExt.Refresh()
                                        M_DGV_DisplayExt.ColumnCount = 31
                                    Catch ex As Exception

                                    End Try
                                    M_DGV_DisplayExt.Rows.Add()
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                                    Dim vLName As String = ""
                                    Dim vAmntValue As String = ""
                                    Try
                                        vLName = row_ledger.SelectSingleNode("LEDGERNAME").InnerText
                                        vAmntValue = row_ledger.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = vLName
                                    If vAmntValue.Contains("-") Then
                                        If vAmntValue.Contains("=") Then
                                            Dim arAmount() = vAmntValue.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = vAmntValue.Replace("-", "")
                                        End If
                                    Else
                                        If vAmntValue.Contains("=") Then
                                            Dim arAmount() = vAmntValue.Split("=")
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                        Else
                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = vAmntValue
                                        End If
                                    End If
                                End If
                                ' cnt counts this entry whether or not its name and amount could
                                ' be read, as in the all-vouchers branch.
                                cnt = cnt + 1
                            Next

                            Try
                                ' As in the all-vouchers branch, a failure in this list skips the
                                ' voucher's remaining ALLLEDGERENTRIES lines but still lets the
                                ' inventory allocations run.
                                Dim rowsList_Allledger As XmlNodeList = row.SelectNodes("ALLLEDGERENTRIES.LIST")
                                ' An ALLLEDGERENTRIES line fills the first row only when
                                ' LEDGERENTRIES gave this voucher nothing. Otherwise the Else
                                ' below appends a row for it.
                                For Each row_Allledger As XmlNode In rowsList_Allledger
                                    If cnt = 0 Then
                                        Dim vLedgerName As String = ""
                                        Dim vAmountValue As String = ""
                                        Try
                                            vLedgerName = row_Allledger.SelectSingleNode("LEDGERNAME").InnerText
                                            vAmountValue = row_Allledger.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = vLedgerName
                                        If vAmountValue.Contains("-") Then
                                            If vAmountValue.Contains("=") Then
                                                Dim arAmount() = vAmountValue.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = vAmountValue.Replace("-", "")
                                            End If
                                        Else
                                            If vAmountValue.Contains("=") Then
                                                Dim arAmount() = vAmountValue.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = vAmountValue
                                            End If
                                        End If
                                        Dim vTransType As String = Nothing
                                        Try
                                            vTransType = row_Allledger.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' The checkbox and DB_DisplayResults are read for each
                                        ' ledger line, so both layouts below behave exactly as in
                                        ' the all-vouchers branch.
                                        If M_Chk_CostCentre1.Checked = True Then
                                            If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then
                                                Dim row_cost_centre As XmlNodeList = row_Allledger.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim m As Integer = 0
                                                m = row_cost_centre.Count

                                                ' A line without category allocations is reduced to
                                                ' an empty row here as well.
                                                If m = 0 Then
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
                                                    ' n starts at 0 for this line and k is reset for
                                                    ' each category, so the first category always takes
                                                    ' the n ≤ 1 path and starts on the voucher's first
                                                    ' row.
                                                    Dim j As Integer = 0
                                                    Dim k As Integer = 0
                                                    Dim n As Integer = 0
                                                    ' Categories map to cell groups by their position in
                                                    ' Ary_ListOfCC, and the n offset places later
                                                    ' categories beside the first.
                                                    For Each row1 As XmlNode In row_cost_centre
                                                        vCostCategory = ""
                                                        vCostCenter = ""
                                                        vCostCenterAmount = ""
                                                        k = 0
                                                        ' Ary_ListOfCC is read again for each category. All
                                                        ' four lookups repeat each time, and missing
                                                        ' positions stay Nothing.
                                                        Dim vCC0 As String = Nothing
                                                        Dim vCC1 As String = Nothing
                                                        Dim vCC2 As String = Nothing
                                                        Dim vCC3 As String = Nothing
                                                        Try
                                                            vCC0 = Ary_ListOfCC.Item(0)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            vCC1 = Ary_ListOfCC.Item(1)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            vCC2 = Ary_ListOfCC.Item(2)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            vCC3 = Ary_ListOfCC.Item(3)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            ' The i-th centre of a category taken here, counting
                                                            ' from 0, lands on row R + i, where R is the
                                                            ' voucher's first row, because n equals RowCount - R
                                                            ' when the category starts.
                                                            If n > 1 Then
                                                                vCostCategory = row1.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If vCostCategory = vCC0 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim a As Integer = 0
                                                                            a = n
                                                                            ' Example: after categories spanning three rows n is
                                                                            ' 3, so RowCount - 3 is row R and this vCC0 centre
                                                                            ' fills cells 8 to 11 there.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(8).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(9).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(11).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC1 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim a As Integer = 0
                                                                            a = n
                                                                            ' After a vCC0 category with two centres n is 2.
                                                                            ' This vCC1 category's first centre goes to cells 12
                                                                            ' to 15 of row R, and a second centre to R+1.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(12).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(13).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(14).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(14).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(15).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(15).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC2 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim a As Integer = 0
                                                                            a = n
                                                                            ' The third group, cells 16 to 19, is filled row by
                                                                            ' row from R, beside whatever the first two groups
                                                                            ' hold on those rows.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(16).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(17).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(18).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(18).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(19).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(19).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC3 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim a As Integer = 0
                                                                            a = n
                                                                            ' The fourth group, cells 20 to 23, starts on row R
                                                                            ' as well. Its k centres extend n by k - 1 once the
                                                                            ' category ends.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(20).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(21).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(22).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(22).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(23).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(23).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                            Else
                                                                ' With n at 0 or 1, the voucher's first row is still
                                                                ' the grid's last row, so the category starts there.
                                                                vCostCategory = row1.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If vCostCategory = vCC0 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' The first vCC0 centre uses the voucher's first
                                                                            ' row. Each further centre appends a row holding
                                                                            ' only cells 8 to 11.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC1 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' A vCC1 category taken at n ≤ 1 starts on the
                                                                            ' voucher's first row, leaving cells 8 to 11 of that
                                                                            ' row empty if no vCC0 category came before it.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC2 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Cells 16 to 19 of the last row take this vCC2
                                                                            ' centre. Appended rows move the last row down one
                                                                            ' centre at a time.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC3 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Cells 20 to 23 take this vCC3 centre. Only the
                                                                            ' first centre shares the voucher's first row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = vCostCenterAmount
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
                                                        ' Same n update: k after a first category, n + k - 1
                                                        ' after later ones.
                                                        If n = 0 Then
                                                            ' After the first matched category of the line, n
                                                            ' equals its centre count, which is the number of
                                                            ' rows from R to the bottom.
                                                            n = k
                                                        ElseIf k > 0 Then
                                                            ' Example: a vCC0 category with 1 centre leaves n at
                                                            ' 1, and a vCC1 category with 3 centres then gives 1
                                                            ' + 3 - 1 = 3.
                                                            n = n + k - 1
                                                        End If
                                                        j = j + 4
                                                    Next
                                                End If
                                            ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                                                ' Column-Wise on the voucher's first row records one
                                                ' flag for this line when Rb_Monthly_CCVouchers is
                                                ' on, then lists every allocation in cells 8 to 11.
                                                Dim rowsList_category_cost_centre As XmlNodeList = row_Allledger.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim s As Integer = 0
                                                s = rowsList_category_cost_centre.Count

                                                ' Flags for the next voucher's blanking check are
                                                ' recorded only with Rb_Monthly_CCVouchers on.
                                                If Rb_Monthly_CCVouchers.Checked = True Then
                                                    If s = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If

                                                ' k spans all categories of the line. Only the very
                                                ' first allocation shares the voucher's first row,
                                                ' and every later one appends a row.
                                                Dim k As Integer = 0

                                                For Each row_mainCat As XmlNode In rowsList_category_cost_centre
                                                    vCostCategory = ""
                                                    vCostCenter = ""
                                                    vCostCenterAmount = ""

                                                    vCostCategory = row_mainCat.SelectSingleNode("CATEGORY").InnerText
                                                    Dim rowsList_ledger_cost_centre As XmlNodeList = row_mainCat.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                    For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                        vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                        vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                        If k = 0 Then
                                                        Else
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If
                                                        ' Each allocation's category is repeated on its own
                                                        ' row, so a category with two centres shows its name
                                                        ' in cell 8 on two consecutive rows.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = vCostCategory
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = vCostCenter
                                                        If vCostCenterAmount.Contains("-") Then
                                                            If vCostCenterAmount.Contains("=") Then
                                                                Dim arAmount() = vCostCenterAmount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                            End If
                                                        Else
                                                            If vCostCenterAmount.Contains("=") Then
                                                                Dim arAmount() = vCostCenterAmount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = vCostCenterAmount
                                                            End If
                                                        End If

                                                        k = k + 1
                                                    Next
                                                    ' These assignments sit after the centre loop but
                                                    ' inside the category loop, so they run even for a
                                                    ' category that has no centres.
                                                    Previous_VoucherType = vType 'Vch Type
                                                    Previous_VoucherNumber = vNo    'Vch Num

                                                Next
                                            End If
                                        End If
                                    Else
                                        ' The Else is taken for each ALLLEDGERENTRIES line once
                                        ' any entry of the shown voucher has been placed.
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31
                                        Catch ex As Exception

                                        End Try
                                        ' A later ALLLEDGERENTRIES line gets its own row before
                                        ' its cost centres are read.
                                        M_DGV_DisplayExt.Rows.Add()
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                                        Dim v1LedgerName As String = ""
                                        Dim v1AmountValue As String = ""
                                        Try
                                            v1LedgerName = row_Allledger.SelectSingleNode("LEDGERNAME").InnerText
                                            v1AmountValue = row_Allledger.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = v1LedgerName

                                        If v1AmountValue.Contains("-") Then

                                            If v1AmountValue.Contains("=") Then
                                                Dim arAmount() = v1AmountValue.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = v1AmountValue.Replace("-", "")
                                            End If
                                        Else
                                            If v1AmountValue.Contains("=") Then
                                                Dim arAmount() = v1AmountValue.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = v1AmountValue
                                            End If
                                        End If

                                        Dim vTrans1Type As String = Nothing
                                        Try
                                            vTrans1Type = row_Allledger.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception
                                        End Try

                                        If M_Chk_CostCentre1.Checked = True Then
                                            If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then
                                                Dim row_cost_centre As XmlNodeList = row_Allledger.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim m As Integer = 0
                                                m = row_cost_centre.Count

                                                ' A later line without categories is reduced to an
                                                ' empty row here. The voucher's other rows keep
                                                ' their content.
                                                If m = 0 Then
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
                                                    ' j, k and n are declared per ledger line, so the
                                                    ' offsets below count from the row just added for
                                                    ' this line.
                                                    Dim j As Integer = 0
                                                    Dim k As Integer = 0
                                                    Dim n As Integer = 0
                                                    ' Same category layout as the first-row branch
                                                    ' above, starting on the row just added.
                                                    For Each row1 As XmlNode In row_cost_centre
                                                        vCostCategory = ""
                                                        vCostCenter = ""
                                                        vCostCenterAmount = ""
                                                        k = 0
                                                        Dim vCC0 As String = Nothing
                                                        Dim vCC1 As String = Nothing
                                                        Dim vCC2 As String = Nothing
                                                        Dim vCC3 As String = Nothing
                                                        Try
                                                            vCC0 = Ary_ListOfCC.Item(0)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            vCC1 = Ary_ListOfCC.Item(1)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            vCC2 = Ary_ListOfCC.Item(2)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            vCC3 = Ary_ListOfCC.Item(3)
                                                        Catch ex As Exception
                                                        End Try
                                                        Try
                                                            ' Here R is the row added for this line, and the
                                                            ' i-th centre of a later category lands on R + i.
                                                            If n > 1 Then
                                                                vCostCategory = row1.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If vCostCategory = vCC0 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim a As Integer = 0
                                                                            a = n
                                                                            ' Example: n is 2 after a vCC2 category with two
                                                                            ' centres, so this vCC0 centre fills cells 8 to 11
                                                                            ' of row R, beside that category's first centre.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(8).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(9).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(11).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC1 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim a As Integer = 0
                                                                            a = n
                                                                            ' A vCC1 category after others fills cells 12 to 15,
                                                                            ' starting on this line's row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(12).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(13).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(14).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(14).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(15).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(15).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC2 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim a As Integer = 0
                                                                            a = n
                                                                            ' Cells 16 to 19 at RowCount - a. With a fixed
                                                                            ' offset, each appended row moves the target down by
                                                                            ' one.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(16).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(17).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(18).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(18).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(19).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(19).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC3 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            Dim a As Integer = 0
                                                                            a = n
                                                                            ' Cells 20 to 23 at RowCount - a, the last group,
                                                                            ' starting on this line's row.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(20).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(21).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(22).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(22).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(23).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - a).Cells(23).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                            Else
                                                                ' With n at 0 or 1 the row added for this line is
                                                                ' still the last, so the category starts on it.
                                                                vCostCategory = row1.SelectSingleNode("CATEGORY").InnerText
                                                                Try
                                                                    If vCostCategory = vCC0 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' The first centre shares this line's row, and later
                                                                            ' centres append rows that hold only cells 8 to 11.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC1 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Cells 12 to 15 of the last row take this vCC1
                                                                            ' centre for the later ledger line.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(12).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(13).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(14).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(15).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC2 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Cells 16 to 19 of the last row take this vCC2
                                                                            ' centre.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(16).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(17).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(18).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(19).Value = vCostCenterAmount
                                                                                End If
                                                                            End If
                                                                            k = k + 1
                                                                        Next
                                                                    ElseIf vCostCategory = vCC3 Then
                                                                        Dim rowsList_ledger_cost_centre As XmlNodeList = row1.SelectNodes("COSTCENTREALLOCATIONS.LIST")
                                                                        For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                                            vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                                            vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                                            If k = 0 Then
                                                                                '    'if code added for add row while k = 0
                                                                            Else
                                                                                M_DGV_DisplayExt.Rows.Add()
                                                                            End If
                                                                            ' Cells 20 to 23 of the last row take this vCC3
                                                                            ' centre.
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(20).Value = vCostCategory
                                                                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(21).Value = vCostCenter
                                                                            If vCostCenterAmount.Contains("-") Then
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = arAmount(1).Replace("-₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(22).Value = vCostCenterAmount.Replace("-", "")
                                                                                End If
                                                                            Else
                                                                                If vCostCenterAmount.Contains("=") Then
                                                                                    Dim arAmount() = vCostCenterAmount.Split("=")
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = arAmount(1).Replace(" ₹ ", "")
                                                                                Else
                                                                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(23).Value = vCostCenterAmount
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
                                                        ' Same n update as in the other Row-Wise blocks.
                                                        If n = 0 Then
                                                            n = k
                                                        ElseIf k > 0 Then
                                                            ' Example: a vCC3 category with 2 centres after a
                                                            ' one-centre vCC0 category gives n = 1 + 2 - 1 = 2.
                                                            n = n + k - 1
                                                        End If
                                                        j = j + 4
                                                    Next
                                                End If
                                            ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                                                ' The flag rule and layout match the first-row
                                                ' branch. This later line adds one flag when
                                                ' Rb_Monthly_CCVouchers is on.
                                                Dim rowsList_category_cost_centre As XmlNodeList = row_Allledger.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                                Dim s As Integer = 0
                                                s = rowsList_category_cost_centre.Count

                                                If Rb_Monthly_CCVouchers.Checked = True Then
                                                    If s = 0 Then
                                                        Ary_TransWithoutCC_Month.Add("1")
                                                    Else
                                                        Ary_TransWithoutCC_Month.Add("0")
                                                    End If
                                                End If

                                                ' k counts across all categories of the line, so
                                                ' only the first allocation shares the line's row.
                                                Dim k As Integer = 0

                                                ' Categories are written in export order, whether or
                                                ' not Ary_ListOfCC names them.
                                                For Each row_mainCat As XmlNode In rowsList_category_cost_centre
                                                    vCostCategory = ""
                                                    vCostCenter = ""
                                                    vCostCenterAmount = ""

                                                    vCostCategory = row_mainCat.SelectSingleNode("CATEGORY").InnerText
                                                    Dim rowsList_ledger_cost_centre As XmlNodeList = row_mainCat.SelectNodes("COSTCENTREALLOCATIONS.LIST")

                                                    For Each row_cost_alloc As XmlNode In rowsList_ledger_cost_centre
                                                        vCostCenter = row_cost_alloc.SelectSingleNode("NAME").InnerText
                                                        vCostCenterAmount = row_cost_alloc.SelectSingleNode("AMOUNT").InnerText
                                                        If k = 0 Then
                                                        Else
                                                            M_DGV_DisplayExt.Rows.Add()
                                                        End If
                                                        ' The first allocation reuses the row added for this
                                                        ' line. Each later allocation appends a row with
                                                        ' only cells 8 to 11 filled.
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(8).Value = vCostCategory
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(9).Value = vCostCenter
                                                        If vCostCenterAmount.Contains("-") Then
                                                            If vCostCenterAmount.Contains("=") Then
                                                                Dim arAmount() = vCostCenterAmount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = arAmount(1).Replace("-₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(10).Value = vCostCenterAmount.Replace("-", "")
                                                            End If
                                                        Else
                                                            If vCostCenterAmount.Contains("=") Then
                                                                Dim arAmount() = vCostCenterAmount.Split("=")
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = arAmount(1).Replace(" ₹ ", "")
                                                            Else
                                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(11).Value = vCostCenterAmount
                                                            End If
                                                        End If

                                                        k = k + 1
                                                    Next
                                                    ' The last category of the last such line in the run
                                                    ' decides the values these fields keep.
                                                    Previous_VoucherType = vType 'Vch Type
                                                    Previous_VoucherNumber = vNo    'Vch Num

                                                Next
                                            End If
                                        End If
                                    End If
                                    ' The count comes after the line's cost centres. An exception
                                    ' in those centres leaves the loop through the Catch and skips
                                    ' this increment.
                                    cnt = cnt + 1
                                Next
                            Catch ex As Exception
                            End Try
                            Try
                                ' Inventory accounting allocations follow the same first-row rule
                                ' through the shared cnt.
                                Dim row_cost_centre As XmlNodeList = row.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                ' The inventory accounting allocations of a shown voucher follow
                                ' the ledger lists, continuing the same cnt.
                                For Each row_Allinventory As XmlNode In row_cost_centre
                                    If cnt = 0 Then
                                        Dim vLedgerName As String = ""
                                        Dim vAmountValue As String = ""
                                        Try
                                            vLedgerName = row_Allinventory.SelectSingleNode("LEDGERNAME").InnerText
                                            vAmountValue = row_Allinventory.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        ' Reached only with cnt at 0, that is, when neither ledger
                                        ' list gave this voucher an entry. The allocation then
                                        ' fills the row already holding the narration.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = vLedgerName
                                        If vAmountValue.Contains("-") Then
                                            If vAmountValue.Contains("=") Then
                                                Dim arAmount() = vAmountValue.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = vAmountValue.Replace("-", "")
                                            End If
                                        Else
                                            If vAmountValue.Contains("=") Then
                                                Dim arAmount() = vAmountValue.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = vAmountValue
                                            End If
                                        End If
                                    Else
                                        Try
                                            M_DGV_DisplayExt.Refresh()
                                            M_DGV_DisplayExt.ColumnCount = 31
                                        Catch ex As Exception

                                        End Try
                                        ' Later allocations append rows with date, type, number
                                        ' and party but no narration.
                                        M_DGV_DisplayExt.Rows.Add()
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                                        Dim v2LedgerName As String = ""
                                        Dim v2AmountValue As String = ""
                                        Try
                                            v2LedgerName = row_Allinventory.SelectSingleNode("LEDGERNAME").InnerText
                                            v2AmountValue = row_Allinventory.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = v2LedgerName
                                        If v2AmountValue.Contains("-") Then
                                            If v2AmountValue.Contains("=") Then
                                                Dim arAmount() = v2AmountValue.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = v2AmountValue.Replace("-", "")
                                            End If
                                        Else
                                            If v2AmountValue.Contains("=") Then
                                                Dim arAmount() = v2AmountValue.Split("=")
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                            Else
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = v2AmountValue
                                            End If
                                        End If
                                    End If
                                    ' cnt keeps counting across allocations, so only the first
                                    ' entry of the whole voucher ever reused its first row.
                                    cnt = cnt + 1
                                Next
                            Catch ex As Exception
                            End Try
                        ElseIf SelectedVoucher2.Contains("Payroll") And LCase(vType) = LCase("payroll") Then
                            ' ch_tel_row_count is the index this voucher's first row will take.
                            ' The pay-head lookup and the Salary Payable sum below look only at
                            ' rows from here on, so rows of other vouchers are never merged or
                            ' summed.
                            Dim ch_tel_row_count = M_DGV_DisplayExt.RowCount
                            ' Any exception in the payroll layout ends this voucher's rows at that
                            ' point and skips the Salary Payable line; rows already added stay.
                            Try
                                ' Payroll vouchers add no flags to Ary_TransWithoutCC_Month. The
                                ' next voucher's blanking check therefore finds an empty list and
                                ' never empties their rows.
                                Try
                                    M_DGV_DisplayExt.Refresh()
                                    M_DGV_DisplayExt.ColumnCount = 31
                                Catch ex As Exception

                                End Try
                                ' The first row is added whatever follows, so a payroll voucher
                                ' with no EMPLOYEEENTRIES still shows a row with only its header
                                ' cells.
                                M_DGV_DisplayExt.Rows.Add()
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                                ' The payroll voucher's first row also carries the narration.
                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(7).Value = vLedgerTransactionId

                                ' Pay heads come from each employee's PAYHEADALLOCATIONS. The
                                ' first employee's pay heads each get a row, the first of them on
                                ' the voucher row. Later employees' amounts are folded into those
                                ' rows by pay-head name, so the voucher shows one row per pay
                                ' head, not one per employee.
                                Dim rowsList_cost As XmlNodeList = row.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                ' cnt_row counts employees. Only the first employee, at cnt_row 0,
                                ' lays out rows freely; every later employee is merged into them.
                                Dim cnt_row As Integer = 0
                                ' Employee entries are read only under CATEGORYENTRY.LIST. The
                                ' LEDGERENTRIES and ALLLEDGERENTRIES of a payroll voucher are not
                                ' listed, and no cost-centre detail is shown for it.
                                For Each ledgerentry As XmlNode In rowsList_cost
                                    If cnt_row = 0 Then
                                        Dim rowsList_sub_ledger As XmlNodeList = ledgerentry.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        ' cnt counts the first employee's pay heads, so the first
                                        ' one reuses the voucher row and each later one appends a
                                        ' row.
                                        Dim cnt As Integer = 0
                                        ' These are declared outside the loop. A pay head missing
                                        ' PAYHEADNAME therefore keeps the previous pay head's name
                                        ' and amount and is listed again under it.
                                        Dim subLedgerName As String = ""
                                        Dim subLedgerAmount As String = ""
                                        For Each payheadalllocation As XmlNode In rowsList_sub_ledger
                                            ' The first pay head goes onto the voucher's first row
                                            ' beside the narration. Duplicate pay-head names
                                            ' within this first employee each still get their own
                                            ' row.
                                            If cnt = 0 Then
                                                Try
                                                    subLedgerName = payheadalllocation.SelectSingleNode("PAYHEADNAME").InnerText
                                                    subLedgerAmount = payheadalllocation.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = subLedgerName
                                                ' Same sign rule as for ledger amounts: text with
                                                ' "-" goes to the debit cell without the sign.
                                                If subLedgerAmount.Contains("-") Then
                                                    If subLedgerAmount.Contains("=") Then
                                                        Dim arAmount() = subLedgerAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = subLedgerAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If subLedgerAmount.Contains("=") Then
                                                        Dim arAmount() = subLedgerAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = subLedgerAmount
                                                    End If
                                                End If
                                            Else
                                                Try
                                                    M_DGV_DisplayExt.Refresh()
                                                    M_DGV_DisplayExt.ColumnCount = 31
                                                Catch ex As Exception

                                                End Try
                                                ' Appended pay-head rows repeat date, type, number
                                                ' and party but not the narration.
                                                M_DGV_DisplayExt.Rows.Add()
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(6).Value = vPartyName
                                                Try
                                                    ' If AMOUNT alone is missing, the new name is shown
                                                    ' with the previous pay head's amount, because the
                                                    ' name is assigned before the failing read.
                                                    subLedgerName = payheadalllocation.SelectSingleNode("PAYHEADNAME").InnerText
                                                    subLedgerAmount = payheadalllocation.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = subLedgerName
                                                If subLedgerAmount.Contains("-") Then
                                                    If subLedgerAmount.Contains("=") Then
                                                        Dim arAmount() = subLedgerAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = subLedgerAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If subLedgerAmount.Contains("=") Then
                                                        Dim arAmount() = subLedgerAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = subLedgerAmount
                                                    End If
                                                End If
                                            End If
                                            ' cnt only tells the first pay head apart from the
                                            ' others. Its final value is not used after the loop.
                                            cnt = cnt + 1
                                        Next
                                    Else
                                        ' For the second and later employees each pay head is
                                        ' merged into this voucher's existing row, or given a new
                                        ' row if not yet seen.
                                        Dim rowsList_sub_ledger As XmlNodeList = ledgerentry.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim cnt As Integer = 0
                                        ' Because these are declared outside the pay-head loop, a
                                        ' later pay head missing PAYHEADNAME repeats the previous
                                        ' one's name. The search below then finds that row and
                                        ' adds the previous amount to it a second time.
                                        Dim subLedgerName As String = ""
                                        Dim subLedgerAmount As String = ""
                                        For Each payheadalllocation As XmlNode In rowsList_sub_ledger
                                            Try
                                                subLedgerName = payheadalllocation.SelectSingleNode("PAYHEADNAME").InnerText
                                                subLedgerAmount = payheadalllocation.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            ' exist and exist_i are reset for each pay head, so
                                            ' one pay head's match never carries over to the next.
                                            Dim exist As Boolean = False
                                            Dim exist_i As Integer = 0

                                            ' The search runs from this voucher's first row to the
                                            ' last, comparing cell 1 with the pay-head name, and
                                            ' the first match is used.
                                            For i As Integer = ch_tel_row_count To M_DGV_DisplayExt.RowCount - 1
                                                ' The search starts at this voucher's first row, so
                                                ' pay heads with the same name in earlier vouchers
                                                ' are never updated.
                                                If M_DGV_DisplayExt.Rows(i).Cells(1).Value = subLedgerName Then
                                                    exist = True
                                                    exist_i = i
                                                    ' The first matching row takes the amount. A second
                                                    ' row with the same name, which can come from the
                                                    ' first employee, is never added to.
                                                    Exit For
                                                Else
                                                    exist = False
                                                End If
                                            Next
                                            If exist = True Then
                                                If subLedgerAmount.Contains("-") Then
                                                    If subLedgerAmount.Contains("=") Then
                                                        Dim arAmount() = subLedgerAmount.Split("=")
                                                        ' Both the stored text and the new amount go through
                                                        ' CDec, so 1500.50 already stored plus 200.25 gives
                                                        ' 1700.75. A side never written holds Nothing,
                                                        ' which CDec reads as 0, so a pay head first seen as
                                                        ' a credit can still collect debits. Text that is not
                                                        ' a number throws and ends this voucher as described
                                                        ' at the top of the payroll branch.
                                                        M_DGV_DisplayExt.Rows(exist_i).Cells(4).Value = CDec(M_DGV_DisplayExt.Rows(exist_i).Cells(4).Value) + CDec(arAmount(1).Replace("-₹ ", ""))
                                                    Else
                                                        ' Example: cell 4 holds the text "1500.00" and this
                                                        ' employee's AMOUNT is "-200.00". The hyphen is
                                                        ' removed and cell 4 becomes the Decimal 1700.00.
                                                        M_DGV_DisplayExt.Rows(exist_i).Cells(4).Value = CDec(M_DGV_DisplayExt.Rows(exist_i).Cells(4).Value) + CDec(subLedgerAmount.Replace("-", ""))
                                                    End If
                                                Else
                                                    If subLedgerAmount.Contains("=") Then
                                                        Dim arAmount() = subLedgerAmount.Split("=")
                                                        ' Example: cell 5 holds "800.00" and AMOUNT is "x =
                                                        ' ₹ 50.00". The piece after "=" loses " ₹ " and cell
                                                        ' 5 becomes 850.00.
                                                        M_DGV_DisplayExt.Rows(exist_i).Cells(5).Value = CDec(M_DGV_DisplayExt.Rows(exist_i).Cells(5).Value) + CDec(arAmount(1).Replace(" ₹ ", ""))
                                                    Else
                                                        ' After a merge the cell holds a Decimal rather than
                                                        ' text. The Salary Payable sum below reads both
                                                        ' kinds through CDec.
                                                        M_DGV_DisplayExt.Rows(exist_i).Cells(5).Value = CDec(M_DGV_DisplayExt.Rows(exist_i).Cells(5).Value) + CDec(subLedgerAmount)
                                                    End If
                                                End If
                                            Else
                                                ' A pay head the first employee did not have gets a
                                                ' new row, without the party name.
                                                Try
                                                    M_DGV_DisplayExt.Refresh()
                                                    M_DGV_DisplayExt.ColumnCount = 31
                                                Catch ex As Exception

                                                End Try
                                                ' A pay head not found in this voucher's rows gets a
                                                ' row appended at the bottom, which is still inside
                                                ' the voucher's range for later searches.
                                                M_DGV_DisplayExt.Rows.Add()
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                                ' The new row shows the pay-head name, but neither
                                                ' the party nor the narration.
                                                M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = subLedgerName
                                                If subLedgerAmount.Contains("-") Then
                                                    If subLedgerAmount.Contains("=") Then
                                                        Dim arAmount() = subLedgerAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = arAmount(1).Replace("-₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = subLedgerAmount.Replace("-", "")
                                                    End If
                                                Else
                                                    If subLedgerAmount.Contains("=") Then
                                                        Dim arAmount() = subLedgerAmount.Split("=")
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = arAmount(1).Replace(" ₹ ", "")
                                                    Else
                                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = subLedgerAmount
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                    ' cnt_row increases per employee whether or not that employee
                                    ' had any pay heads.
                                    cnt_row = cnt_row + 1

                                Next
                                ' The balancing line is added only if no row of this voucher is
                                ' already named Salary Payable, in any case. Its amount is this
                                ' voucher's debits minus its credits, written to the credit cell
                                ' so the two columns then agree. For example, 30000 of debit pay
                                ' heads and 5000 of credit ones put 25000 in cell 5. A negative
                                ' difference is written as a positive number in cell 4.
                                Dim exist_SalPayable = False
                                For i As Integer = ch_tel_row_count To M_DGV_DisplayExt.RowCount - 1
                                    ' Any row of this voucher already named Salary Payable, in any
                                    ' case, prevents the balancing line.
                                    If LCase(M_DGV_DisplayExt.Rows(i).Cells(1).Value) = LCase("Salary Payable") Then
                                        exist_SalPayable = True
                                        Exit For
                                    End If
                                Next
                                ' A voucher that already lists Salary Payable, for example as a
                                ' pay head, gets no balancing line, so its debits and credits are
                                ' left as they are.
                                If exist_SalPayable = False Then
                                    Try
                                        M_DGV_DisplayExt.Refresh()
                                        M_DGV_DisplayExt.ColumnCount = 31
                                    Catch ex As Exception
                                    End Try
                                    ' The row is added before the sum so that its date, type and
                                    ' number are set. Its empty amount cells add 0 to the totals.
                                    M_DGV_DisplayExt.Rows.Add()
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(0).Value = vDispDate
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(2).Value = vType
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(3).Value = vNo
                                    ' Both totals start at 0 and cover only the rows from
                                    ' ch_tel_row_count to the end, which are this voucher's rows.
                                    Dim Salpayable_debt_amt As Decimal = 0
                                    Dim Salpayable_credt_amt As Decimal = 0
                                    ' The row just added falls inside the summed range, but its
                                    ' cells 4 and 5 are still Nothing, which CDec reads as 0. The
                                    ' result must be written only after this loop, or the line
                                    ' would count itself.
                                    For i As Integer = ch_tel_row_count To M_DGV_DisplayExt.RowCount - 1
                                        ' CDec reads text with the current culture's separators. A
                                        ' cell holding text that is not a number throws, and the
                                        ' Catch of the payroll branch then leaves this row without
                                        ' a name or amount.
                                        Salpayable_debt_amt = Salpayable_debt_amt + CDec(M_DGV_DisplayExt.Rows(i).Cells(4).Value)
                                        Salpayable_credt_amt = Salpayable_credt_amt + CDec(M_DGV_DisplayExt.Rows(i).Cells(5).Value)
                                    Next
                                    ' The name is written only after the sum, so the new row is
                                    ' not taken for an existing Salary Payable line.
                                    M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    If Salpayable_debt_amt - Salpayable_credt_amt < 0 Then
                                        ' Example: debits total 4000 and credits 6000. The
                                        ' difference is -2000, so 6000 - 4000 = 2000 goes to cell
                                        ' 4 and the two sides then agree.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(4).Value = Salpayable_credt_amt - Salpayable_debt_amt
                                    Else
                                        ' Example: debits 30000 and credits 5000 put 25000 in cell
                                        ' 5. A difference of exactly 0 also comes here and writes
                                        ' 0 before the row is removed.
                                        M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - 1).Cells(5).Value = Salpayable_debt_amt - Salpayable_credt_amt
                                    End If
                                    If (Salpayable_debt_amt - Salpayable_credt_amt) = 0 Then
                                        ' A zero difference removes the line again. This includes
                                        ' a voucher with no pay heads, where only the voucher's
                                        ' first row and this new row exist; the first row stays in
                                        ' the grid.
                                        M_DGV_DisplayExt.Rows.RemoveAt(M_DGV_DisplayExt.RowCount - 1)
                                    End If
                                End If

                            Catch ex As Exception

                            End Try
                            ' The payroll voucher is listed once, whatever other items are checked.
                            Exit For
                        End If
                    Next
                Next
                ' The last voucher has no following voucher to run the check above, so it is
                ' checked here.
                If Not Ary_TransWithoutCC_Month.Contains("0") Then
                    For i As Integer = 1 To If(Ary_TransWithoutCC_Month.Count = 0, 0, M_DGV_DisplayExt.RowCount - Prev_FirstRow)
                        For c As Integer = 0 To 29
                            M_DGV_DisplayExt.Rows(M_DGV_DisplayExt.RowCount - i).Cells(c).Value = ""
                        Next
                    Next
                End If
                ' The flags are cleared once the run completes, so the next call starts with an
                ' empty list. A run that ends in the Catch below skips this clear.
                Ary_TransWithoutCC_Month.Clear()
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
