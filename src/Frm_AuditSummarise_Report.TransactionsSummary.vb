' Builds an all-transactions day book for the chosen date range. A voucher export request made
' from the two date pickers goes out through Response_TallyRequest, and the cleaned XML reply is
' parsed into DGV_Display rows of date, name, type, number and an amount in a debit or credit
' column. Payroll vouchers are built per pay head, merging later employees' repeated heads and
' adding a balancing Salary Payable line; other vouchers get one row per entry from three lists.
' Amounts are stripped to digits and dots, and the grid is pasted through the clipboard onto a
' new, formatted Excel worksheet, or a No Records Found sheet when empty.
Imports System.Data.OleDb

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.IO
Imports System.Math

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Takes no parameters: its inputs are the two date pickers and the reply text, and its outputs
    ''' are the rows of DGV_Display and a new worksheet in the active workbook. Most steps sit in
    ''' their own Try with an empty Catch, so a failing step is skipped and the next one still runs.
    ''' The caller sees no exception from this method.
    ''' </summary>
    Private Sub TransactionsSummary()
        ' With alerts off, Excel raises no confirmation prompts during the sheet work below, and
        ' with screen updating off the many Select calls are not redrawn one by one. Screen
        ' updating is turned back on in the request-failure path and the final Catch; alerts are
        ' turned back on in the final Catch.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        STartProgressBar()
        Try
            Dim StrResult As String = Nothing
            ' RequestXML is declared outside this method and is cleared here before the new
            ' request text is assigned, while Response_TallyRequest is called with no arguments.
            RequestXML = Nothing

            Try

                ' The request asks for a Voucher collection in XML for the range from
                ' Dtp_StartDate to Dtp_EndDate. Each date is written as day/month/year without
                ' zero padding and wrapped in literal double quotes, so day 5 of month 3 becomes
                ' 5/3 followed by a slash and the four-digit year. Of the fetched fields, only
                ' DATE, VOUCHERTYPENAME, VOUCHERNUMBER and the entry lists are read back below.
                RequestXML = "<ENVELOPE>" &
                            "<HEADER>" &
                            "<VERSION>1</VERSION>" &
                            "<TALLYREQUEST>Export</TALLYREQUEST>" &
                            "<TYPE>Collection</TYPE>" &
                            "<ID>List of All Sales Vouchers</ID>" &
                            "</HEADER>" &
                            "<BODY>" &
                            "<DESC>" &
                            "<STATICVARIABLES>" &
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                            "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE>" &
                            "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE>" &
                            "</STATICVARIABLES>" &
                            "<TDL>" &
                            "<TDLMESSAGE>" &
                            "<COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" &
                            "<TYPE>Voucher</TYPE>" &
                            "<FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY,ISOPTIONAL</FETCH>" &
                            "</COLLECTION>" &
                            "</TDLMESSAGE>" &
                            "</TDL>" &
                            "</DESC>" &
                            "</BODY>" &
                            "</ENVELOPE>"

                StrResult = Nothing
                ' The return value is the raw reply text. An exception raised here, or while the
                ' request string was being built, lands in the Catch further down, which reports
                ' it and leaves the method.
                StrResult = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply, wherever it appears. If the
                    ' reply is Nothing, Replace throws, the empty Catch keeps StrResult as
                    ' Nothing, and the check further down turns that into an early exit.
                    StrResult = StrResult.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' The progress bar is closed before the message box appears, and screen updating
                ' is turned back on before the method returns.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            EndProgressBar()

            ' The fetch progress bar is closed and a new one is opened for the parsing and sheet
            ' work that follows.
            STartProgressBar()
            ' In Visual Basic, comparing a String to Nothing with = also matches the empty string,
            ' so both a missing reply and an empty one end the method here, with no sheet created
            ' and no message shown.
            If StrResult = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try

                Dim input As String = StrResult
                ' Encoded line breaks and &quot; are removed from the whole response before
                ' parsing. Because &quot; is removed too, quote characters written as entities
                ' disappear from every value, not only from narration.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regex.Replace(input, "")
                StrResult = result
            Catch ex As Exception
            End Try

            Try

                ' The reply is first parsed straight from memory. If that throws, for example on
                ' characters the XML parser rejects, GetNewXMLFile is given the text and the
                ' document is loaded from test_Db.XML under pfFolderPath instead; that file is
                ' deleted near the end of the method.
                Dim doc As New Xml.XmlDocument
                Try
                    doc.Load(New StringReader(StrResult))
                Catch ex As Exception
                    GetNewXMLFile(StrResult)
                    ' If this second load also throws, the exception ends the whole parse step: no
                    ' voucher rows are added, and the method goes on to build the sheet from
                    ' whatever the grid already holds.
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' Only VOUCHER elements at this exact path are read. An absent path gives an empty
                ' list, so the loop adds nothing.
                Dim nodes As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                For Each no As Xml.XmlNode In nodes
                    ' The three fields start empty for each voucher and are read in one Try, so a
                    ' missing element stops the reads after it. Without a DATE node, type and
                    ' number also stay empty, and without VOUCHERTYPENAME the number stays empty.
                    Dim strDate As String = ""
                    Dim strVoucherType As String = ""
                    Dim strVoucherNumber As String = ""
                    Dim StrNew As String = Nothing

                    Try
                        strDate = no.SelectSingleNode("DATE").InnerText
                        strVoucherType = no.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' Attendance vouchers add no rows at all. Unlike the payroll test
                            ' below, no LCase is applied to this comparison.
                            If strVoucherType = "Attendance" Then Continue For
                        Catch ex As Exception

                        End Try
                        strVoucherNumber = no.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' DATE is read as eight characters in year, month, day order: characters
                        ' 0-3 are the year, 4-5 the month and 6-7 the day. The CDate line only
                        ' checks that the parts form a valid date; its result is overwritten at
                        ' once by day, month name from getMonthName and year. An empty DATE leaves
                        ' StrNew as Nothing, so column 0 stays blank.
                        If strDate IsNot Nothing AndAlso strDate <> "" Then
                            StrNew = CDate(strDate.Substring(6, 2) & "/" & strDate.Substring(4, 2) & "/" & strDate.Substring(0, 4))
                            StrNew = strDate.Substring(6, 2) & " " & getMonthName(strDate.Substring(4, 2)) & " " & strDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' The Catch builds the same display text when CDate rejects the parts. A
                        ' DATE shorter than eight characters makes Substring throw here too; that
                        ' exception is not caught per voucher, so it ends the loop over the
                        ' remaining vouchers, and rows added so far are kept.
                        StrNew = strDate.Substring(6, 2) & " " & getMonthName(strDate.Substring(4, 2)) & " " & strDate.Substring(0, 4)
                    End Try
                    Dim col_cnt As Integer = DGV_Display.Columns.Count
                    ' Payroll vouchers, matched through LCase, are built from employee pay head
                    ' allocations, and every other type is built from ledger entries in the Else
                    ' branch. In every row cell 0 is the display date, 1 the ledger or pay head
                    ' name, 2 the voucher type, 3 the voucher number, 4 amounts that carried a
                    ' minus sign and 5 all other amounts.
                    If LCase(strVoucherType) = LCase("payroll") Then
                        ' rowIndex is the row count before this voucher adds anything, so rows
                        ' from rowIndex onward belong to this voucher alone. The pay head merge
                        ' search and the Salary Payable check and totals are limited to that
                        ' range; with 12 rows already present, this voucher's rows start at index
                        ' 12.
                        Dim rowIndex As Integer = DGV_Display.RowCount
                        Try
                            Try
                                DGV_Display.Refresh()
                                ' Setting ColumnCount to 6 before each Rows.Add makes cells 0 to 5
                                ' exist for the writes that follow; an exception here is ignored
                                ' and the add still runs.
                                DGV_Display.ColumnCount = 6
                            Catch ex As Exception

                            End Try
                            ' This row is added before any pay head is read, and the first pay
                            ' head of the first employee fills it. A voucher with no employee
                            ' entries keeps a row holding only date, type and number; its Salary
                            ' Payable row is added and then removed again because both totals are
                            ' 0.
                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = StrNew
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strVoucherType
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strVoucherNumber
                            ' Each EMPLOYEEENTRIES.LIST under any CATEGORYENTRY.LIST is one
                            ' employee. rowCnt counts them, and only the first employee writes
                            ' rows without checking for existing pay head names.
                            Dim nodeArray As Xml.XmlNodeList = no.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")


                            Dim rowCnt As Integer = 0
                            For Each nodea As Xml.XmlNode In nodeArray
                                If rowCnt = 0 Then

                                    ' For the first employee each pay head gets its own row, even
                                    ' when a name repeats: colcnt 0 fills the row added above, and
                                    ' each later pay head adds a new row.
                                    Dim nodeMain As Xml.XmlNodeList = nodea.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim colcnt As Integer = 0
                                    Dim strLedger1 As String = ""
                                    Dim strAmount1 As String = ""
                                    For Each no1 As Xml.XmlNode In nodeMain
                                        If colcnt = 0 Then
                                            Try
                                                ' strLedger1 and strAmount1 are declared outside the
                                                ' loop, so if PAYHEADNAME is missing both keep the
                                                ' previous pay head's values, and if only AMOUNT is
                                                ' missing the previous amount is written under the
                                                ' new name.
                                                strLedger1 = no1.SelectSingleNode("PAYHEADNAME").InnerText
                                                strAmount1 = no1.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            'add data
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strLedger1
                                            ' An amount containing a minus sign goes to column 4
                                            ' without its sign, any other to column 5. When the
                                            ' text contains =, only the part after it is kept and
                                            ' the currency prefix is stripped: a=-₹ 1500.00 splits
                                            ' into a and -₹ 1500.00 and stores 1500.00. Characters
                                            ' left over are removed by the final pass after the
                                            ' loop.
                                            If strAmount1.Contains("-") Then
                                                If strAmount1.Contains("=") Then
                                                    ' Licheck(1) is the text between the first and the
                                                    ' second =, so anything after a second = is dropped;
                                                    ' a string with no text after its = stores an empty
                                                    ' value.
                                                    Dim Licheck As String() = strAmount1.Split("="c)
                                                    Dim lr As String = Licheck(1)
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount1.Replace("-", "")

                                                End If
                                            Else
                                                If strAmount1.Contains("=") Then
                                                    Dim Licheck As String() = strAmount1.Split("="c)
                                                    Dim lr As String = Licheck(1)
                                                    ' The credit branch removes a space, the currency
                                                    ' sign and a space. A part after = with no leading
                                                    ' space, such as ₹ 2000, passes through unchanged
                                                    ' here and keeps its sign and space until the final
                                                    ' pass removes them.
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount1

                                                End If

                                            End If
                                        Else
                                            'add data
                                            Try
                                                DGV_Display.Refresh()
                                                DGV_Display.ColumnCount = 6
                                            Catch ex As Exception

                                            End Try
                                            ' Each later pay head of the first employee gets a
                                            ' fresh row that repeats the voucher's date, type and
                                            ' number.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = StrNew
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strVoucherType
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strVoucherNumber
                                            Try
                                                strLedger1 = no1.SelectSingleNode("PAYHEADNAME").InnerText
                                                strAmount1 = no1.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strLedger1
                                            If strAmount1.Contains("-") Then
                                                If strAmount1.Contains("=") Then
                                                    Dim Licheck As String() = strAmount1.Split("="c)
                                                    Dim lr As String = Licheck(1)
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount1.Replace("-", "")

                                                End If
                                            Else
                                                If strAmount1.Contains("=") Then
                                                    Dim Licheck As String() = strAmount1.Split("="c)
                                                    Dim lr As String = Licheck(1)
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount1

                                                End If

                                            End If
                                        End If
                                        colcnt = colcnt + 1
                                    Next
                                Else

                                    ' From the second employee on, each pay head is matched by
                                    ' name against this voucher's rows and its amount is added
                                    ' into the matching row; only unmatched names add a row. Two
                                    ' employees with Basic of 20000 and 18000 give one Basic row
                                    ' holding 38000.
                                    Dim nodeMain As Xml.XmlNodeList = nodea.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim colcnt As Integer = 0
                                    Dim strLedger1 As String = ""
                                    Dim strAmount1 As String = ""
                                    For Each no1 As Xml.XmlNode In nodeMain

                                        Try
                                            strLedger1 = no1.SelectSingleNode("PAYHEADNAME").InnerText
                                            strAmount1 = no1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        ' The search runs from rowIndex to the last row and stops
                                        ' at the first row whose column 1 equals the pay head
                                        ' name, which becomes chk_indx. If the first employee
                                        ' produced two rows with that name, only the first of them
                                        ' receives later amounts.
                                        Dim isexist As Boolean = False
                                        Dim chk_indx As Integer = 0
                                        For r1 As Integer = rowIndex To DGV_Display.RowCount - 1
                                            If DGV_Display.Rows(r1).Cells(1).Value = strLedger1 Then
                                                isexist = True
                                                chk_indx = r1
                                                Exit For
                                            Else
                                                isexist = False
                                            End If
                                        Next
                                        ' The new amount is added to the column chosen by its own
                                        ' sign, not by the column the matched row already uses, so
                                        ' a row holding 20000 in column 5 that meets -500 ends up
                                        ' with 500 in column 4 as well.
                                        If isexist = True Then

                                            If strAmount1.Contains("-") Then
                                                If strAmount1.Contains("=") Then
                                                    Dim Licheck As String() = strAmount1.Split("="c)
                                                    Dim lr As String = Licheck(1)
                                                    ' CDec adds the stored value and the new amount
                                                    ' without rounding. An existing
                                                    ' "1000" plus "1250.75" stores 2250.75, and an empty
                                                    ' cell counts as 0. Text that CDec cannot read
                                                    ' throws to the Catch below, so the rest of this
                                                    ' voucher's pay heads and its Salary Payable row are
                                                    ' not written.
                                                    DGV_Display.Rows(chk_indx).Cells(4).Value = CDec(DGV_Display.Rows(chk_indx).Cells(4).Value) + CDec(lr.Replace("-₹ ", ""))
                                                Else
                                                    DGV_Display.Rows(chk_indx).Cells(4).Value = CDec(DGV_Display.Rows(chk_indx).Cells(4).Value) + CDec(strAmount1.Replace("-", ""))

                                                End If
                                            Else
                                                If strAmount1.Contains("=") Then
                                                    Dim Licheck As String() = strAmount1.Split("="c)
                                                    Dim lr As String = Licheck(1)
                                                    DGV_Display.Rows(chk_indx).Cells(5).Value = CDec(DGV_Display.Rows(chk_indx).Cells(5).Value) + CDec(lr.Replace(" ₹ ", ""))
                                                Else
                                                    DGV_Display.Rows(chk_indx).Cells(5).Value = CDec(DGV_Display.Rows(chk_indx).Cells(5).Value) + CDec(strAmount1)

                                                End If
                                            End If

                                        Else
                                            'add data
                                            Try
                                                DGV_Display.Refresh()
                                                DGV_Display.ColumnCount = 6
                                            Catch ex As Exception

                                            End Try
                                            ' An unmatched name gets its own row, filled the same
                                            ' way as the first employee's rows.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = StrNew
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strVoucherType
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strVoucherNumber
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strLedger1
                                            If strAmount1.Contains("-") Then
                                                If strAmount1.Contains("=") Then
                                                    Dim Licheck As String() = strAmount1.Split("="c)
                                                    Dim lr As String = Licheck(1)
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount1.Replace("-", "")

                                                End If
                                            Else
                                                If strAmount1.Contains("=") Then
                                                    Dim Licheck As String() = strAmount1.Split("="c)
                                                    Dim lr As String = Licheck(1)
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount1

                                                End If
                                            End If
                                        End If
                                    Next
                                End If

                                rowCnt = rowCnt + 1
                            Next
                            'Salary Payable ----------------
                            Dim isSalaryPayab As Boolean = False
                            ' The search ignores case and covers only this voucher's rows, so a
                            ' Salary Payable pay head that came with the export prevents the
                            ' balancing row from being added.
                            For r As Integer = rowIndex To DGV_Display.RowCount - 1
                                If LCase(DGV_Display.Rows(r).Cells(1).Value) = LCase("Salary Payable") Then
                                    isSalaryPayab = True
                                    Exit For
                                End If
                            Next
                            If isSalaryPayab = False Then
                                Try
                                    DGV_Display.Refresh()
                                    DGV_Display.ColumnCount = 6
                                Catch ex As Exception

                                End Try

                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = StrNew
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strVoucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strVoucherNumber
                                ' The balancing line is the debit total minus the credit total
                                ' over this voucher's rows, written to the credit column, or as a
                                ' positive debit when the credits are larger. The new
                                ' row is still empty and adds 0. Debits of 50000 and credits of
                                ' 8000 give a Salary Payable credit of 42000.
                                Dim drSum As Decimal = 0
                                Dim crSum As Decimal = 0
                                For r As Integer = rowIndex To DGV_Display.RowCount - 1
                                    ' Each cell is converted from Object at run time: empty cells
                                    ' count as 0 and text such as 1500.00 is read as a number.
                                    ' Text that cannot be read, such as an amount still carrying a
                                    ' currency sign, throws, and the Catch below skips the rest of
                                    ' this voucher, leaving the new row with only date, type and
                                    ' number.
                                    drSum = drSum + DGV_Display.Rows(r).Cells(4).Value
                                    crSum = crSum + DGV_Display.Rows(r).Cells(5).Value
                                Next
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = "Salary Payable"
                                If drSum - crSum < 0 Then
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = crSum - drSum
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = drSum - crSum
                                End If
                                ' A Decimal compared with Nothing is compared with 0, so a voucher
                                ' whose debits and credits already balance, say 8000 against 8000,
                                ' loses the Salary Payable row that was just added.
                                If drSum - crSum = Nothing Then
                                    DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                End If
                            End If
                            'Salary Payable ----------------
                        Catch ex As Exception

                        End Try

                    Else

                        Try
                            DGV_Display.Refresh()
                            DGV_Display.ColumnCount = 6
                        Catch ex As Exception

                        End Try

                        ' Non-payroll vouchers get one row before any entry is read.
                        ' strLedger_rowcnt then counts across all three entry lists, so only the
                        ' first entry found in any of them fills this row and each later entry
                        ' adds its own; a voucher with no entries keeps this row with an empty
                        ' name and no amounts.
                        DGV_Display.Rows.Add()
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = StrNew
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strVoucherType
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strVoucherNumber

                        ' Entries are taken in this order: LEDGERENTRIES.LIST, then
                        ' ALLLEDGERENTRIES.LIST, then ACCOUNTINGALLOCATIONS.LIST under
                        ' ALLINVENTORYENTRIES.LIST. Unlike payroll, repeated ledger names are not
                        ' merged and no balancing row is added.
                        Dim ledgerNodes As Xml.XmlNodeList = no.SelectNodes("LEDGERENTRIES.LIST")
                        Dim strLedger_rowcnt As Integer = 0
                        For Each no0 As Xml.XmlNode In ledgerNodes
                            If strLedger_rowcnt = 0 Then
                                Dim strLedger0 As String = ""
                                Dim strAmount0 As String = ""
                                Try
                                    ' If LEDGERNAME is missing, both strings stay empty and the
                                    ' row gets no name and an empty credit; if only AMOUNT is
                                    ' missing, the name is written with an empty credit.
                                    strLedger0 = no0.SelectSingleNode("LEDGERNAME").InnerText
                                    strAmount0 = no0.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                'add data
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strLedger0
                                ' The routing matches the payroll rows: a minus sign sends the
                                ' amount to column 4, any other to column 5, and text containing =
                                ' keeps only the part after the first =.
                                If strAmount0.Contains("-") Then
                                    If strAmount0.Contains("=") Then
                                        Dim Licheck As String() = strAmount0.Split("="c)
                                        Dim lr As String = Licheck(1)
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount0.Replace("-", "")

                                    End If
                                Else
                                    If strAmount0.Contains("=") Then
                                        Dim Licheck As String() = strAmount0.Split("="c)
                                        Dim lr As String = Licheck(1)
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount0.Replace("-", "")

                                    End If

                                End If
                            Else
                                'add data
                                Try
                                    DGV_Display.Refresh()
                                    DGV_Display.ColumnCount = 6
                                Catch ex As Exception

                                End Try
                                ' Each further ledger entry adds a row that repeats the voucher's
                                ' date, type and number. strName1 and strAmount1 are new for every
                                ' entry, so a missing field leaves them empty instead of carrying
                                ' over the previous entry's values.
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = StrNew
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strVoucherType
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strVoucherNumber
                                Dim strName1 As String = ""
                                Dim strAmount1 As String = ""
                                Try
                                    strName1 = no0.SelectSingleNode("LEDGERNAME").InnerText
                                    strAmount1 = no0.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception

                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strName1
                                If strAmount1.Contains("-") Then
                                    If strAmount1.Contains("=") Then
                                        Dim Licheck As String() = strAmount1.Split("="c)
                                        Dim lr As String = Licheck(1)
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount1.Replace("-", "")

                                    End If
                                Else
                                    If strAmount1.Contains("=") Then
                                        Dim Licheck As String() = strAmount1.Split("="c)
                                        Dim lr As String = Licheck(1)
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount1.Replace("-", "")

                                    End If

                                End If

                            End If

                            strLedger_rowcnt = strLedger_rowcnt + 1
                        Next

                        Try
                            ' This list runs in its own Try, so an exception here stops only this
                            ' list and the inventory allocations below are still read.
                            ' strLedger_rowcnt is not reset, so the first entry here fills the
                            ' voucher row only when LEDGERENTRIES.LIST was empty.
                            Dim allLedgerNodes As Xml.XmlNodeList = no.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each no0 As Xml.XmlNode In allLedgerNodes
                                If strLedger_rowcnt = 0 Then
                                    Dim strLedger0 As String = ""
                                    Dim strAmount0 As String = ""
                                    Try
                                        strLedger0 = no0.SelectSingleNode("LEDGERNAME").InnerText
                                        strAmount0 = no0.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    'add data
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strLedger0
                                    If strAmount0.Contains("-") Then
                                        If strAmount0.Contains("=") Then
                                            Dim Licheck As String() = strAmount0.Split("="c)
                                            Dim lr As String = Licheck(1)
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount0.Replace("-", "")

                                        End If
                                    Else
                                        If strAmount0.Contains("=") Then
                                            Dim Licheck As String() = strAmount0.Split("="c)
                                            Dim lr As String = Licheck(1)
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount0.Replace("-", "")

                                        End If

                                    End If
                                Else
                                    'add data
                                    Try
                                        DGV_Display.Refresh()
                                        DGV_Display.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = StrNew
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strVoucherType
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strVoucherNumber
                                    Dim strName1 As String = ""
                                    Dim strAmount1 As String = ""
                                    Try
                                        strName1 = no0.SelectSingleNode("LEDGERNAME").InnerText
                                        strAmount1 = no0.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strName1
                                    If strAmount1.Contains("-") Then
                                        If strAmount1.Contains("=") Then
                                            Dim Licheck As String() = strAmount1.Split("="c)
                                            Dim lr As String = Licheck(1)
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount1.Replace("-", "")

                                        End If
                                    Else
                                        If strAmount1.Contains("=") Then
                                            Dim Licheck As String() = strAmount1.Split("="c)
                                            Dim lr As String = Licheck(1)
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount1.Replace("-", "")

                                        End If

                                    End If

                                End If

                                strLedger_rowcnt = strLedger_rowcnt + 1
                            Next
                        Catch ex As Exception

                        End Try

                        Try
                            ' Allocations nested under each inventory entry are the third source
                            ' and continue the same count, so a voucher with one entry in
                            ' LEDGERENTRIES.LIST and two allocations here gives three rows.
                            Dim allLedgerNodes2 As Xml.XmlNodeList = no.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each no0 As Xml.XmlNode In allLedgerNodes2
                                If strLedger_rowcnt = 0 Then
                                    Dim strLedger0 As String = ""
                                    Dim strAmount0 As String = ""
                                    Try
                                        strLedger0 = no0.SelectSingleNode("LEDGERNAME").InnerText
                                        strAmount0 = no0.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    'add data
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strLedger0
                                    If strAmount0.Contains("-") Then
                                        If strAmount0.Contains("=") Then
                                            Dim Licheck As String() = strAmount0.Split("="c)
                                            Dim lr As String = Licheck(1)
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount0.Replace("-", "")

                                        End If
                                    Else
                                        If strAmount0.Contains("=") Then
                                            Dim Licheck As String() = strAmount0.Split("="c)
                                            Dim lr As String = Licheck(1)
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount0.Replace("-", "")

                                        End If

                                    End If
                                Else
                                    'add data
                                    Try
                                        DGV_Display.Refresh()
                                        DGV_Display.ColumnCount = 6
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = StrNew
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strVoucherType
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strVoucherNumber
                                    Dim strName1 As String = ""
                                    Dim strAmount1 As String = ""
                                    Try
                                        strName1 = no0.SelectSingleNode("LEDGERNAME").InnerText
                                        strAmount1 = no0.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strName1
                                    If strAmount1.Contains("-") Then
                                        If strAmount1.Contains("=") Then
                                            Dim Licheck As String() = strAmount1.Split("="c)
                                            Dim lr As String = Licheck(1)
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lr.Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strAmount1.Replace("-", "")

                                        End If
                                    Else
                                        If strAmount1.Contains("=") Then
                                            Dim Licheck As String() = strAmount1.Split("="c)
                                            Dim lr As String = Licheck(1)
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lr.Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strAmount1.Replace("-", "")

                                        End If

                                    End If

                                End If

                                strLedger_rowcnt = strLedger_rowcnt + 1
                            Next
                        Catch ex As Exception

                        End Try

                    End If
                Next
            Catch ex As Exception

            End Try

            ' Final pass over both amount columns: every character other than 0-9 and "." is
            ' removed, so currency signs, spaces, commas and minus signs go. "1,25,000.00" becomes
            ' "125000.00", and a negative amount shows without its sign. The cells
            ' end up holding text.
            Try
                For k As Integer = 0 To DGV_Display.Rows.Count - 1
                    ' Only cells holding a value are cleaned, so a debit or credit cell that was
                    ' never set stays blank instead of becoming text.
                    If DGV_Display.Rows(k).Cells(4).Value IsNot Nothing Then
                        DGV_Display.Rows(k).Cells(4).Value = DGV_Display.Rows(k).Cells(4).Value.ToString().Replace("-", "")

                        Dim input As String = DGV_Display.Rows(k).Cells(4).Value

                        If input <> Nothing Then
                            ' For Each walks the string as it was when the loop began, even though
                            ' input is reassigned inside the loop, and each Replace removes all
                            ' occurrences of that character at once, so a repeated comma is gone
                            ' after its first match.
                            For Each ch In input
                                Select Case ch
                                    Case "1"c To "9"c, "0"c, "."c
                                    Case Else
                                        input = input.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display.Rows(k).Cells(4).Value = input
                    End If

                    If DGV_Display.Rows(k).Cells(5).Value IsNot Nothing Then
                        ' A Decimal left in column 5 by a payroll merge is turned into its string
                        ' form by this assignment before cleaning; column 4 was already turned
                        ' into text when its minus signs were dropped.
                        Dim input As String = DGV_Display.Rows(k).Cells(5).Value

                        If input <> Nothing Then
                            For Each ch In input
                                Select Case ch
                                    Case "1"c To "9"c, "0"c, "."c
                                    Case Else
                                        input = input.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If

                        DGV_Display.Rows(k).Cells(5).Value = input
                    End If
                Next
            Catch ex As Exception

            End Try

            ' Grid columns 4 and 5 become sheet columns E and F, which are given the Comma style
            ' and right alignment further down.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight

            GFName = "DayBook"
            ' An empty grid gives a sheet with only a bold No Records Found in A1; the method then
            ' deletes the temporary XML file and returns without the formatting steps below.
            If DGV_Display.RowCount = 0 Then
                Dim xlWorkSheet1 As Object
                ' Worksheets.Add with only the After argument places the new sheet right after the
                ' active one, and Excel makes the new sheet active, which is why the following
                ' lines address ActiveSheet.
                xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim strSheet As String = "All_Transactions"
                ' If anything in this block throws, the empty Catch lets execution fall through to
                ' the E:F formatting and AutoFilter steps after the If, on whichever sheet is then
                ' active.
                Try
                    Dim sheetname As String = ListOfSheetNames(strSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Try
                        If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    Catch ex As Exception

                    End Try
                    Exit Sub
                Catch ex As Exception

                End Try
            Else
                Dim xlWorkSheet1 As Object
                xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim strSheet As String = "All_Transactions"
                Try
                    ' The name from ListOfSheetNames is kept in SheetFileName, and tabname holds
                    ' it with $ appended, so a sheet named X gives X$.
                    SheetFileName = ListOfSheetNames(strSheet)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    tabname = SheetFileName & "$"
                Catch ex As Exception

                End Try
                ' This is the new sheet's name, which keeps Excel's default name if the rename
                ' above failed.
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name


                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 gets the grid's header texts, one per grid column, so the pasted data must
                ' start on row 2.
                For C As Integer = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, C + 1) = DGV_Display.Columns(C).HeaderText.ToString
                Next

                Dim numberFormatColIndexari As New ArrayList()
                Try
                    For Each col As DataGridViewColumn In Me.DGV_Display.Columns
                        If col.Tag = "N" Or col.Tag = "c" Or col.Tag = "D" Then
                            numberFormatColIndexari.Add(col.Index)
                        End If
                    Next
                Catch ex As Exception

                End Try

                Dim xlWorkSheet As Object
                xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet

                Dim missing As Object = Reflection.Missing.Value
                With xlWorkSheet
                    xlWorkSheet.Range("A1", missing).EntireRow.Font.Bold = True
                End With

                ' The rows are copied as text without headers: SelectAll plus GetClipboardContent
                ' gives tab-separated columns with one line per row, which Excel splits into cells
                ' when pasted. This text replaces whatever was on the clipboard, and
                ' Clipboard.Clear below leaves it empty.
                Me.DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.DGV_Display.SelectAll()
                Dim dataObj As DataObject = Me.DGV_Display.GetClipboardContent()
                Dim dataString As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataString, TextDataFormat.UnicodeText)

                With xlWorkSheet
                    ' The paste target starts at A2 and covers one sheet row per grid row: with 6
                    ' columns and 40 rows it runs from A2 to row 41 in the column whose letter
                    ' ConvertToLetter returns for 6.
                    xlWorkSheet.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, missing).Select()
                    xlWorkSheet.Paste()
                    Clipboard.Clear()
                End With

                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Alignment is set in layers: the used range goes top and left, then the header
                ' row is centred and column A is right-aligned further down, and the later setting
                ' wins where they overlap.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' Each used column still wider than 80 after AutoFit is capped at 80 and its text
                ' is wrapped, so long names break across lines instead of widening the sheet.
                For c As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1).select()
                Next
                Try
                    ' Column A, which holds the date text, ends up right-aligned, replacing the
                    ' left alignment given to it earlier.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
            End If

            Try
                ' Columns E and F hold the debit and credit amounts; the built-in Comma style
                ' shows them as numbers with thousands separators. On the empty-grid path these
                ' steps run only when that path threw before returning.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()

            'TO DISPLAY THE FILTER OPTION
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Try
                ' The temporary file is deleted if present, whichever way the reply was loaded,
                ' and a failed delete is ignored.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            Catch ex As Exception

            End Try

            EndProgressBar()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
            ' Reached only when an exception escapes the body above; it turns screen updating and
            ' alerts back on and swallows the error.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
