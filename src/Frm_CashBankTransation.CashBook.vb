' Builds a cash-transaction listing from an XML voucher response. Each voucher becomes one grid
' row per ledger entry in DGV_Display_CT, amounts are reduced to digits and dots, and the grid is
' copied into a new Excel worksheet. When Chk_CBOBCB is checked, an ODBC query fetches opening and
' closing balances for the ledger "Cash". Those rows are shaped on a temporary sheet in the same
' column layout, pasted under the export, and re-sorted. Grid positions 0 date, 1 ledger, 2 type,
' 3 number, 4 and 5 amounts, 6 party and 7 narration are shared by parsing, cleanup and column
' removal.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole flow in one pass. Most steps sit in empty catches, so a failing step is
    ''' skipped silently and the next one still runs against whatever state the grid or workbook is
    ''' in.
    ''' </summary>
    Sub CashBook()

        ' Alerts are off so the later sheet rename and sheet delete run without confirmation
        ' prompts. Screen updating is off so the many Select calls do not redraw. Both are
        ' switched back on at the normal end and in the outer catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            StartProgressBar1()

            Dim Response_TallyRequest As String = Nothing
            ' Cleared first, so a failed gReSecFld read leaves Nothing rather than the value from
            ' an earlier run.
            RequestXML = Nothing

            Try
                Try
                    RequestXML = gReSecFld

                Catch ex As Exception

                End Try
                Response_TallyRequest = Nothing
                ' The response is taken as one string, and every later step works on this text
                ' rather than on a live connection.
                Response_TallyRequest = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" character is removed from the response wherever it occurs,
                    ' including inside names and narration, before any parsing.
                    Response_TallyRequest = Response_TallyRequest.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Only the outer Try around the fetch reports a connection error. Failures of the
                ' inner steps are swallowed and leave Response_TallyRequest as it was.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' HttpReplace is called a second time here, whether or not the call inside the
                ' fetch block threw.
                HttpReplace()
            Catch ex As Exception

            End Try
            EndProgressBar()


            STartProgressBar()
            ' In Visual Basic, comparing a string to Nothing with = is also true for an empty
            ' string. So a missing response and an empty one both end the method here, with no
            ' message shown.
            If Response_TallyRequest = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = Response_TallyRequest
                ' Removes the encoded CR/LF and &quot; entities as text before parsing, so
                ' line breaks and double quotes in names and narration are dropped rather than
                ' decoded. The CR LF pair is listed first so it is removed as one match.
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = pattern.Replace(input, "")
                Response_TallyRequest = result
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument would
                ' reject the text. It is turned into a space rather than removed so that adjacent
                ' words stay apart.
                Response_TallyRequest = Response_TallyRequest.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As New XmlDocument
                Try
                    ' The first attempt parses the cleaned string in memory. If that throws,
                    ' GetNewXMLFile is called with the same text and the document is loaded from
                    ' test_Db.XML under pfFolderPath, the same path that is deleted again after
                    ' the export.
                    doc.Load(New StringReader(Response_TallyRequest))
                Catch ex As Exception
                    GetNewXMLFile(Response_TallyRequest)

                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' Only VOUCHER elements at this exact absolute path are read. A response with a
                ' different envelope yields an empty list, and later the "No Records" message.
                Dim vouchers As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                For Each voucher As XmlNode In vouchers
                    Dim Vrc_Date As String = ""
                    Dim Vrc_type As String = ""
                    Dim Vrc_no As String = ""
                    Dim Vrc_part As String = ""
                    Dim Vrc_narr As String = Nothing
                    Dim myVrcDate As String = Nothing
                    ' Defaults to "NO" so that a voucher whose header reads fail part way is
                    ' treated as not optional.
                    Dim aIsOpt As String = "NO"
                    Try
                        ' SelectSingleNode returns Nothing for a missing element, and reading
                        ' InnerText on it then throws. Because these four reads share one Try, a
                        ' missing VOUCHERTYPENAME also leaves the number and the optional flag
                        ' unread.
                        Vrc_Date = voucher.SelectSingleNode("DATE").InnerText
                        Vrc_type = voucher.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Vrc_no = voucher.SelectSingleNode("VOUCHERNUMBER").InnerText
                        aIsOpt = voucher.SelectSingleNode("ISOPTIONAL").InnerText
                        ' The flag is compared case-insensitively, so "yes", "Yes" and "YES" all
                        ' mark the voucher. A voucher number "12" then becomes "(Optional)12".
                        If LCase(aIsOpt) = LCase("Yes") Then
                            Vrc_no = "(Optional)" & Vrc_no
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Party and narration each have their own Try. A voucher without them
                        ' still gets a row, with an empty party and a Nothing narration.
                        Vrc_part = voucher.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        Vrc_narr = voucher.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        If Vrc_Date IsNot Nothing AndAlso Vrc_Date <> "" Then
                            ' DATE is read as eight characters in year-month-day order: positions
                            ' 0-3 are the year, 4-5 the month and 6-7 the day. The display value
                            ' is rebuilt as day, getMonthName of the month, and year, separated by
                            ' spaces. If CDate rejects the day/month/year text, the catch builds
                            ' the same display string, so the shown form does not depend on CDate
                            ' succeeding.
                            myVrcDate = CDate(Vrc_Date.Substring(6, 2) & "/" & Vrc_Date.Substring(4, 2) & "/" & Vrc_Date.Substring(0, 4))
                            myVrcDate = Vrc_Date.Substring(6, 2) & " " & getMonthName(Vrc_Date.Substring(4, 2)) & " " & Vrc_Date.Substring(0, 4)

                        End If
                    Catch ex As Exception
                        ' A DATE shorter than 8 characters makes
                        ' this line throw too. That exception ends the whole voucher loop, and
                        ' rows already added stay in the grid.
                        myVrcDate = Vrc_Date.Substring(6, 2) & " " & getMonthName(Vrc_Date.Substring(4, 2)) & " " & Vrc_Date.Substring(0, 4)
                    End Try
                    Try
                        DGV_Display_CT.Refresh()
                        ' Setting ColumnCount to 11 makes cells 0 to 10 exist before any index is
                        ' written. Once the grid already has 11 columns the assignment changes
                        ' nothing, so repeating it for each row has no further effect.
                        DGV_Display_CT.ColumnCount = 11
                    Catch ex As Exception

                    End Try

                    ' The voucher's first row carries the header fields and the narration. The
                    ' first ledger entry found in any of the three entry lists below fills that
                    ' row's ledger and amount cells.
                    DGV_Display_CT.Rows.Add()
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(0).Value = myVrcDate
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(2).Value = Vrc_type
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(3).Value = Vrc_no
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(6).Value = Vrc_part
                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(7).Value = Vrc_narr
                    ' Ledcnt counts entries across all three lists for this voucher, not per list.
                    ' Once it is above zero, every further entry adds its own row, whether it
                    ' comes from LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST or the inventory
                    ' allocations. A voucher with two ledger entries and one allocation gives
                    ' three rows.
                    Dim Ledgers As XmlNodeList = voucher.SelectNodes("LEDGERENTRIES.LIST")
                    Dim Ledcnt As Integer = 0

                    For Each Ledger As XmlNode In Ledgers

                        ' Entry zero fills the row already added for the voucher instead of adding
                        ' a new one. A voucher with a single entry therefore occupies exactly one
                        ' grid row.
                        If Ledcnt = 0 Then
                            Dim LedgName As String = ""
                            Dim Lamount As String = ""
                            Try
                                LedgName = Ledger.SelectSingleNode("LEDGERNAME").InnerText
                                Lamount = Ledger.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception

                            End Try
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgName
                            ' The sign decides the column: amount text containing "-" goes to cell
                            ' 4 and anything else to cell 5. For example "-1500.00" lands in cell
                            ' 4 as "1500.00", while "1500.00" lands in cell 5 unchanged.
                            If Lamount.Contains("-") Then
                                If Lamount.Contains("=") Then

                                    ' Split on "=" returns the pieces between the signs, and index
                                    ' 1 is the text after the first "=". That piece exists because
                                    ' Contains("=") was true; its rupee prefix is stripped before
                                    ' storing.
                                    Dim Newamt() As String = Lamount.Split("=")
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Newamt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Lamount.Replace("-", "")
                                End If
                            Else

                                If Lamount.Contains("=") Then

                                    Dim Newamt() As String = Lamount.Split("=")
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Newamt(1).Replace(" ₹ ", "")
                                Else

                                    ' An empty Lamount, left behind when the reads above fail,
                                    ' also takes this branch and puts an empty string in cell 5.
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Lamount
                                End If

                            End If

                        Else
                            Try
                                DGV_Display_CT.Refresh()
                                DGV_Display_CT.ColumnCount = 11
                            Catch ex As Exception

                            End Try
                            ' Continuation rows repeat date, type, number and party so each row
                            ' can be sorted and filtered on its own. Cell 7 is not copied, so
                            ' narration appears only on the voucher's first row.
                            DGV_Display_CT.Rows.Add()
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(0).Value = myVrcDate
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(2).Value = Vrc_type
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(3).Value = Vrc_no
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(6).Value = Vrc_part

                            Dim LedgName As String = ""
                            Dim Lamount As String = ""
                            Try
                                LedgName = Ledger.SelectSingleNode("LEDGERNAME").InnerText
                                Lamount = Ledger.SelectSingleNode("AMOUNT").InnerText

                            Catch ex As Exception

                            End Try
                            DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgName
                            If Lamount.Contains("-") Then
                                If Lamount.Contains("=") Then

                                    Dim Newamt() As String = Lamount.Split("=")
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Newamt(1).Replace("-₹ ", "")
                                Else
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Lamount.Replace("-", "")
                                End If
                            Else

                                If Lamount.Contains("=") Then

                                    Dim Newamt() As String = Lamount.Split("=")
                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Newamt(1).Replace(" ₹ ", "")
                                Else

                                    DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Lamount
                                End If

                            End If
                        End If
                        Ledcnt = Ledcnt + 1
                    Next

                    Try

                        ' Rows and amounts follow the same rules as the loop above. The Try around
                        ' the whole list means an exception skips the rest of this list for the
                        ' voucher but keeps the rows already added.
                        Dim allLedgers As XmlNodeList = voucher.SelectNodes("ALLLEDGERENTRIES.LIST")

                        For Each allLedger As XmlNode In allLedgers
                            If Ledcnt = 0 Then
                                Dim LedgName As String = ""
                                Dim Lamount As String = ""
                                Try
                                    LedgName = allLedger.SelectSingleNode("LEDGERNAME").InnerText
                                    Lamount = allLedger.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgName
                                If Lamount.Contains("-") Then
                                    If Lamount.Contains("=") Then

                                        Dim Newamt() As String = Lamount.Split("=")
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Newamt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Lamount.Replace("-", "")
                                    End If
                                Else

                                    If Lamount.Contains("=") Then

                                        Dim Newamt() As String = Lamount.Split("=")
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Newamt(1).Replace(" ₹ ", "")
                                    Else

                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Lamount
                                    End If

                                End If

                            Else
                                Try
                                    DGV_Display_CT.Refresh()
                                    DGV_Display_CT.ColumnCount = 11
                                Catch ex As Exception

                                End Try
                                DGV_Display_CT.Rows.Add()

                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(0).Value = myVrcDate
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(2).Value = Vrc_type
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(3).Value = Vrc_no
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(6).Value = Vrc_part
                                Dim LedgName As String = ""
                                Dim Lamount As String = ""
                                Try
                                    LedgName = allLedger.SelectSingleNode("LEDGERNAME").InnerText
                                    Lamount = allLedger.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgName
                                If Lamount.Contains("-") Then
                                    If Lamount.Contains("=") Then

                                        Dim Newamt() As String = Lamount.Split("=")
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Newamt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Lamount.Replace("-", "")
                                    End If
                                Else

                                    If Lamount.Contains("=") Then

                                        Dim Newamt() As String = Lamount.Split("=")
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Newamt(1).Replace(" ₹ ", "")
                                    Else

                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Lamount
                                    End If

                                End If

                            End If

                            Ledcnt = Ledcnt + 1
                        Next
                    Catch ex As Exception

                    End Try
                    Try

                        ' The XPath collects the ACCOUNTINGALLOCATIONS.LIST children of every
                        ' ALLINVENTORYENTRIES.LIST under the voucher, in document order. Each one
                        ' is treated exactly like a ledger entry.
                        Dim allInvLedgers As XmlNodeList = voucher.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                        For Each allInvLedger As XmlNode In allInvLedgers
                            If Ledcnt = 0 Then
                                Dim LedgName As String = ""
                                Dim Lamount As String = ""
                                Try
                                    LedgName = allInvLedger.SelectSingleNode("LEDGERNAME").InnerText
                                    Lamount = allInvLedger.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgName
                                If Lamount.Contains("-") Then
                                    If Lamount.Contains("=") Then

                                        Dim Newamt() As String = Lamount.Split("=")
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Newamt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Lamount.Replace("-", "")
                                    End If
                                Else

                                    If Lamount.Contains("=") Then

                                        Dim Newamt() As String = Lamount.Split("=")
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Newamt(1).Replace(" ₹ ", "")
                                    Else

                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Lamount
                                    End If

                                End If

                            Else
                                Try
                                    DGV_Display_CT.Refresh()
                                    DGV_Display_CT.ColumnCount = 11
                                Catch ex As Exception

                                End Try
                                DGV_Display_CT.Rows.Add()

                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(0).Value = myVrcDate
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(2).Value = Vrc_type
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(3).Value = Vrc_no
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(6).Value = Vrc_part
                                Dim LedgName As String = ""
                                Dim Lamount As String = ""
                                Try
                                    LedgName = allInvLedger.SelectSingleNode("LEDGERNAME").InnerText
                                    Lamount = allInvLedger.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(1).Value = LedgName
                                If Lamount.Contains("-") Then
                                    If Lamount.Contains("=") Then

                                        Dim Newamt() As String = Lamount.Split("=")
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Newamt(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(4).Value = Lamount.Replace("-", "")
                                    End If
                                Else

                                    If Lamount.Contains("=") Then

                                        Dim Newamt() As String = Lamount.Split("=")
                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Newamt(1).Replace(" ₹ ", "")
                                    Else

                                        DGV_Display_CT.Rows(DGV_Display_CT.RowCount - 1).Cells(5).Value = Lamount
                                    End If

                                End If

                            End If

                            Ledcnt = Ledcnt + 1
                        Next
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
            Try
                ' A second pass over every grid row reduces both amount cells to digits and dots
                ' only. For example "₹ 1,500.00" becomes "1500.00". Cells holding Nothing are left
                ' untouched.
                For index As Integer = 0 To DGV_Display_CT.Rows.Count - 1
                    If DGV_Display_CT.Rows(index).Cells(4).Value IsNot Nothing Then
                        ' Minus signs are removed before the character filter, so cell 4 ends up
                        ' as an unsigned magnitude.
                        DGV_Display_CT.Rows(index).Cells(4).Value = DGV_Display_CT.Rows(index).Cells(4).Value.ToString().Replace("-", "")
                        Dim str As String
                        str = DGV_Display_CT.Rows(index).Cells(4).Value
                        If str <> Nothing Then
                            ' For Each walks the string as it was when the loop began, while
                            ' Replace writes new strings into str. Each unwanted character removes
                            ' all of its occurrences at once, so its later repeats are already
                            ' gone from str.
                            For Each c In str

                                Select Case c

                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        str = str.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display_CT.Rows(index).Cells(4).Value = str
                    End If
                    If DGV_Display_CT.Rows(index).Cells(5).Value IsNot Nothing Then
                        Dim str As String
                        str = DGV_Display_CT.Rows(index).Cells(5).Value
                        ' An empty string compares equal to Nothing, so empty cells skip the
                        ' filter and are written back as they were.
                        If str <> Nothing Then
                            For Each c In str

                                Select Case c

                                    Case "0"c To "9"c, "."c
                                    Case Else
                                        str = str.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display_CT.Rows(index).Cells(5).Value = str
                    End If
                Next
            Catch ex As Exception

            End Try
            DGV_Display_CT.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display_CT.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Try
                ' Columns 6 and 7 hold party and narration, and the two checkboxes decide which of
                ' them stay. When both go, 7 is removed before 6. Removing 6 first would shift
                ' narration down to index 6, and the second call would then remove a different
                ' column.
                If Chk_PartyName_CT.Checked = True And Chk_Narration_CT.Checked = True Then
                ElseIf Chk_PartyName_CT.Checked = True Then
                    DGV_Display_CT.Columns.RemoveAt(7)
                ElseIf Chk_Narration_CT.Checked = True Then

                    DGV_Display_CT.Columns.RemoveAt(6)
                Else
                    DGV_Display_CT.Columns.RemoveAt(7)
                    DGV_Display_CT.Columns.RemoveAt(6)
                End If
            Catch ex As Exception

            End Try

            ' GFName is the base sheet name passed to ListOfSheetNames when the export sheet is
            ' named.
            GFName = "Cash_Transactions"

            ' Comparing RowCount with Nothing tests for zero rows. An empty grid ends the method
            ' here, before any worksheet is added.
            If DGV_Display_CT.RowCount = Nothing Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If


            ''''''''''''''''''Export to Excel''''''''''''''''''''''

            Dim ExcelObj As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            ' The sheet just added after the active sheet becomes the active one, so the rename
            ' applies to it. SheetFileName is used later to switch back to this sheet, so it has
            ' to match the name the sheet actually gets.
            Dim SheetName As String = GFName
            Try
                SheetFileName = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Row 1 receives the grid's header texts, one per remaining column, so it already
            ' reflects the party and narration removals.
            For i As Integer = 0 To DGV_Display_CT.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display_CT.Columns(i).HeaderText.ToString()
            Next i

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim xlSheet As Object = xlWorkSheet
            xlSheet.Range("A1", misValue).EntireRow.Font.Bold = True
            ' Grid data reaches Excel through the clipboard. Header text is excluded because row 1
            ' is already written, and selecting the whole grid makes GetClipboardContent return
            ' every cell as tab-separated Unicode text. This replaces the user's clipboard
            ' content, and the clipboard is cleared after the paste.
            DGV_Display_CT.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display_CT.SelectAll()
            Dim s As String = TryCast(DGV_Display_CT.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(s, TextDataFormat.UnicodeText)

            ' The target starts at A2 and spans ColumnCount columns and RowCount rows. With 8
            ' columns and 50 rows it ends at row 51, in the column letter ConvertToLetter returns
            ' for 8.
            xlSheet.Range("A2:" & ConvertToLetter(DGV_Display_CT.ColumnCount) & (DGV_Display_CT.RowCount + 1), misValue).Select()
            xlSheet.Paste()
            Clipboard.Clear()


            xlSheet = Nothing
            releaseObject1(xlWorkSheet)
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

            ' Any column wider than 80 after AutoFit is capped at 80 and wrapped. Long ledger
            ' names or narration then grow the row height instead of the column width.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            Try
                ' Column A and columns D, E and F are right-aligned, overriding the left alignment
                ' set on the used range above.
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
                ' E and F are grid cells 4 and 5, the two amount columns, whichever of party and
                ' narration were kept. Excel's built-in Comma style is applied to both.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            EndProgressBar()

            Try
                ' Removes the file that the fallback XML load reads, only if it exists. A run that
                ' parsed the response in memory finds nothing to delete.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
            Catch ex As Exception

            End Try
            If Chk_CBOBCB.Checked = True Then
                ' LastRow is the first empty row under the exported data, computed before the
                ' temporary sheet exists. The balance rows are pasted there later. It relies on
                ' the used range starting in row 1, which the header write ensures.
                Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Dim CmdTxt As String = Nothing
                Dim CmdTxt1 As String = Nothing

                ' Each query selects constant text for the date, type, blank number, debit and
                ' credit around the ledger's name and balance fields. Single quotes in the period
                ' text are doubled so it stays one SQL string literal: ab'c becomes 'ab''c'. The
                ' date column is overwritten later with StartDate1 and EndDate1.
                CmdTxt = "'" + Txt_StartingPeriod_CT.Text.Replace("'", "''") + "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit"
                CmdTxt1 = "'" + Txt_EndingPeriod_CT.Text.Replace("'", "''") + "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"

                Try

                    STartProgressBar()



                    Dim Trial As Microsoft.Office.Interop.Excel.QueryTable
                    Dim MyConnection As Object = Nothing
                    Dim MyRecordSet As Object = Nothing
                    Dim i As Integer

                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN is
                        ' chosen to match, because an ODBC driver has to match the process
                        ' bitness. If Open throws, the method ends with a message.
                        If IntPtr.Size = 4 Then
                            MyConnection = CreateObject("ADODB.Connection")
                            MyConnection.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            MyConnection = CreateObject("ADODB.Connection")
                            MyConnection.Open("DSN=TallyODBC64_9000;")
                        End If

                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    i = 1
                    Try
                        MyRecordSet = CreateObject("ADODB.Recordset")
                        ' In ADO, CursorLocation 3 is a client-side cursor. The Open arguments 1
                        ' and 3 request a keyset cursor with optimistic locking.
                        MyRecordSet.CursorLocation = 3
                        ' Only the ledger whose name is exactly "Cash" is selected, so this query
                        ' yields its opening-balance row.
                        MyRecordSet.Open("Select " & CmdTxt & " from  Ledger Where $Name = """ & "Cash" & """", MyConnection, 1, 3)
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


                    ' Sheets.Add makes the new sheet active, so the rename and the QueryTable
                    ' target below both refer to this temporary sheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add
                    Try
                        ' If a sheet with this name already exists, the rename throws and the
                        ' fallback appends the current minute, for example "TrailBalance_7".
                        ' TblName records whichever name was used, so the sheet can be deleted
                        ' later.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                        TblName = "TrailBalance"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance_" & Now.Minute
                        TblName = "TrailBalance_" & Now.Minute
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try
                    ' The first QueryTable writes the opening-balance recordset at A1, with its
                    ' field names in row 1 and the data from row 2 onward.
                    Trial = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=MyRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    Trial.Refresh()
                    Try
                        MyRecordSet = CreateObject("ADODB.Recordset")
                        MyRecordSet.CursorLocation = 3
                        MyRecordSet.Open("Select " & CmdTxt1 & " from  Ledger Where $Name =""" & "Cash" & """", MyConnection, 1, 3)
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

                    Dim LastRow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                    ' The closing-balance recordset lands at LastRow1, the first empty row, and
                    ' brings its own field-name row there. That row is deleted below, so the
                    ' closing data moves up into LastRow1.
                    Trial = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=MyRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A" & LastRow1))
                    GlobalVariable1.cDs = New System.Data.DataSet
                    Trial.Refresh()
                    MyConnection.Close
                    MyConnection = Nothing

                    Try
                        Dim StartingPeriod As DateTime = StartDate1
                        Dim EndingPeriod As DateTime = EndDate1
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        ' Selects the header row from A1 to its last filled cell and strips "$"
                        ' from the field names, so "$OpeningBalance" becomes "OpeningBalance".
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                        Globals.ThisAddIn.Application.Selection.replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Rows(LastRow1 & ":" & LastRow1).select
                        Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Excel.XlDirection.xlUp)
                        Dim LastRow2 As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                        ' Rows above LastRow1 are opening rows and get StartDate1 in column A.
                        ' From LastRow1 onward they are closing rows and get EndDate1. Column 5
                        ' holds the balance: a positive value is copied to column 7 with 0 in
                        ' column 6, otherwise its absolute value goes to column 6 with 0 in column
                        ' 7. For example, -2500 gives 2500 in column 6.
                        For i = 2 To LastRow2
                            If i < LastRow1 Then
                                Globals.ThisAddIn.Application.Cells(i, 1).value = StartingPeriod
                            Else
                                Globals.ThisAddIn.Application.Cells(i, 1).value = EndingPeriod
                            End If

                            Try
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
                        ' Deleting the balance column shifts the two amount columns from F and G
                        ' to E and F. That matches the amount columns on the export sheet, so the
                        ' pasted rows line up with them.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()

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

                        ' UsedRange.Address is absolute, for example "$A$1:$F$3". Replacing "$A$1"
                        ' gives "$A$2:$F$3", the data without its header, which is then sorted by
                        ' its second column and copied.
                        Dim lastCol As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        lastCol = lastCol.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(lastCol).select()

                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            .SortFields.Clear()
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With

                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.range(lastCol).select()
                        Globals.ThisAddIn.Application.Selection.Copy


                        ' Back on the export sheet, the balance rows are pasted at LastRow,
                        ' directly under the voucher rows.
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRow).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()

                        ' The same header-less range is rebuilt for the export sheet and sorted by
                        ' column B before the final two-key sort.
                        lastCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                        lastCol = lastCol.Replace("$A$1", "$A$2")
                        Globals.ThisAddIn.Application.ActiveSheet.range(lastCol).select()

                        With Globals.ThisAddIn.Application.ActiveSheet.Sort
                            .SortFields.Clear()
                            .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                            .SetRange(Globals.ThisAddIn.Application.Selection)
                            .Apply()
                        End With

                        Dim lastColVal As String = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                        lastColVal = lastColVal.Replace("$", "")
                        Dim SplArr_lastCol() As String = lastColVal.Split(":")

                        Try
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
                            ' The final sort covers the whole sheet with row 1 treated as a
                            ' header. It orders rows by column A and then by column D, both
                            ' ascending on cell values.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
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
                        ' Copies A2's formatting down all of column A, so every cell in that
                        ' column takes the same format.
                        Globals.ThisAddIn.Application.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Range("A1:A1048576").Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.Range("A2").Select()
                        ' The temporary sheet is deleted by its recorded name. Because
                        ' DisplayAlerts is off, Excel does this without asking.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete
                        Globals.ThisAddIn.Application.Sheets(SheetFileName).Select
                        Globals.ThisAddIn.Application.Cells(1, 1).select()

                        Try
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
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                    End Try
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                End Try

            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on the region around A1 adds filter buttons to the header row of the
                ' active sheet.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                ' HormoniseColName and HormoniseWorksheetName run only after every column and
                ' sheet above is in place.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            ' The form closes once the export has finished, and the Excel settings are restored
            ' after Close returns.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Any exception that escapes the inner handlers ends up here. This restores screen
            ' updating and alerts but shows no message.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
