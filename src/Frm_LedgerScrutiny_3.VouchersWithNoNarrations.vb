' Lists the vouchers in a chosen date range whose narration is empty and writes their accounting
' lines to a new Excel worksheet. An XML export request is built from Dtp_StartDate_Ext and
' Dtp_EndDate_Ext and handed to Response_TallyRequest through the shared RequestXML and gReSecFld
' fields. The reply string is cleaned, parsed into an XmlDocument and walked voucher by voucher.
' Each kept voucher becomes one or more rows of DGV_Voucher, one per ledger or pay-head line, with
' debit and credit amounts in separate columns. The grid is then copied through the clipboard into
' a sheet added after the active one, which is renamed, formatted and filtered. The progress bar
' is started on entry and stopped before each early return and at the end.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.VisualBasic.ApplicationServices


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as one pass with no parameters and no return value, so its results exist only in
    ''' DGV_Voucher and the workbook. Most steps sit in their own Try with an empty Catch, so a
    ''' failing step is skipped and the next one still runs. Only errors outside those blocks reach
    ''' the outer Catch, which reports them and turns screen updating back on.
    ''' </summary>
    Private Sub VouchersWithNoNarrations()
        STartProgressBar()
        Try

            Dim response As String = Nothing


            RequestXML = Nothing
            ' Building the request and calling Response_TallyRequest share this Try, and an
            ' exception from either ends the method with a connection message. Failures inside the
            ' nested Try blocks below are swallowed and never reach that handler.
            Try
                ' The dates are not zero-padded; 5 April 2023 is sent as "5/4/2023" inside
                ' literal double quotes. The FETCH list names the voucher fields the reply
                ' should carry.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration,NARRATION,INSTRUMENTNUMBER,REFERENCE,ENTEREDBY,ISOPTIONAL</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                Try
                    ' The request is stored in both RequestXML and gReSecFld before
                    ' Response_TallyRequest, which takes no argument, is called.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                response = Nothing
                ' The reply comes back as one string holding the whole XML export. The Replace
                ' calls and the regex further down all work on that string before anything is
                ' parsed.
                response = Response_TallyRequest()
                Try
                    ' Every question mark in the reply text is dropped, including any inside
                    ' ledger names or narrations. If the reply is Nothing, Replace throws and the
                    ' empty Catch swallows it, and the Nothing check further down then ends the
                    ' run.
                    response = response.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    ' HttpReplace takes no argument. It runs once inside this Try and again just
                    ' after it, and a failure is ignored each time.
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' The bar is stopped before the modal message box so it isn't left running behind
                ' it. Screen updating is switched back on here because this path returns without
                ' reaching the outer Catch.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Stopping and restarting the bar means the parse and grid-building phase runs under a
            ' freshly started bar. The empty-reply exit just below stops it once more.
            EndProgressBar()
            STartProgressBar()
            ' For a String, "= Nothing" is also true for "", so an empty reply ends the run
            ' just as a missing one does.
            If response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If


            Try
                Dim pt As String = response
                ' Removes the character references for CR/LF, the double quote and U+0004
                ' before parsing. XML 1.0 rejects a reference to U+0004, so XmlDocument.Load
                ' would fail on it. Quote marks disappear from all text as well.
                Dim rgx As New Regex("&#13;&#10;|&#10;|&#13;|&quot;|&#4;", RegexOptions.Compiled)
                Dim p As String = rgx.Replace(pt, "")
                response = p
            Catch ex As Exception
            End Try

            Try
                ' A raw U+0005 is not allowed in XML 1.0 either. It is turned into a space so
                ' the parse can succeed.
                response = response.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try

            ' One Try covers parsing and the whole voucher loop. An exception that escapes an
            ' inner handler ends the loop at that voucher. Because this Catch is empty, the rows
            ' already added are still cleaned and exported below.
            Try

                Dim objXmlDocument As XmlDocument
                objXmlDocument = New XmlDocument
                Try
                    ' XmlDocument.Load reads the cleaned reply in memory through a StringReader,
                    ' so no file is involved on this path.
                    objXmlDocument.Load(New StringReader(response))
                Catch ex As Exception
                    ' If parsing the string fails, the reply is written to a file by
                    ' GetNewXMLFile and loaded from that path instead. Deletion of that file
                    ' comes later, after the sheet has been formatted.
                    GetNewXMLFile(response)
                    Try
                        ' The same path built from pfFolderPath is checked and deleted near the
                        ' end of a run that reaches the sheet formatting.
                        objXmlDocument.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                    Catch ex1 As Exception
                        ' When the file cannot be parsed either, the method returns here with a
                        ' message. No sheet is added, and the AutoFilter step at the very end is
                        ' not reached, because Exit Sub leaves the whole method.
                        EndProgressBar()
                        MessageBox.Show("Error in reading Tally data: " & ex1.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                End Try

                Dim xnList1 As XmlNodeList
                ' The absolute XPath picks only VOUCHER elements under
                ' ENVELOPE/BODY/DATA/COLLECTION. A reply with any other layout yields an empty
                ' list, so the loop adds no rows.
                xnList1 = objXmlDocument.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                Dim vchdate, vchtype, vchnumber, narration As String
                Dim formattedDate As String
                ' Each VOUCHER node is handled on its own. The code reads its header fields, skips
                ' it if its narration isn't empty, formats its date, and then adds its rows by
                ' either the payroll path or the ledger-entry path.
                For Each node As XmlNode In xnList1

                    ' These are reset for every voucher so that a missing element leaves an
                    ' empty value rather than the previous voucher's.
                    vchdate = ""
                    vchtype = ""
                    vchnumber = ""
                    narration = ""
                    ' formattedDate stays Nothing when DATE is empty, so column 0 of that
                    ' voucher's rows is left blank.
                    formattedDate = Nothing

                    ' The three reads share one Try. If DATE is missing, the exception also
                    ' leaves the voucher type and number empty for this voucher.
                    Try
                        vchdate = node.SelectSingleNode("DATE").InnerText
                        vchtype = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        vchnumber = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ' A missing NARRATION element leaves narration as "". Such a voucher
                        ' is treated the same as one with an empty narration and is kept.
                        narration = node.SelectSingleNode("NARRATION").InnerText
                        ' InnerText has already decoded character references, so this only removes
                        ' the sequence where it survives as literal characters in the narration
                        ' text.
                        narration = narration.Replace("&#13;&#10;", "")

                    Catch ex As Exception
                    End Try


                    Try
                        ' Only vouchers whose narration is exactly "" get past here. A
                        ' narration made only of line breaks was already emptied by the regex
                        ' and counts as empty.
                        If narration <> "" Then
                            Continue For
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If vchdate IsNot Nothing AndAlso vchdate <> "" Then
                            ' DATE arrives as yyyyMMdd. CType parses "dd/MM/yyyy" under the
                            ' current culture and may throw. The next line and the Catch build
                            ' the same text either way, for example "20230405" gives "05 " &
                            ' getMonthName("04") & " 2023".
                            formattedDate = CType(vchdate.Substring(6, 2) & "/" & vchdate.Substring(4, 2) & "/" & vchdate.Substring(0, 4), Date)
                            formattedDate = vchdate.Substring(6, 2) & " " & getMonthName(vchdate.Substring(4, 2)) & " " & vchdate.Substring(0, 4)

                        End If
                    Catch ex As Exception
                        ' This runs only when the lines above threw. If DATE is shorter than eight
                        ' characters, Substring throws again here. That exception leaves this
                        ' Catch and reaches the Try around the whole loop, so no later vouchers
                        ' are processed.
                        formattedDate = vchdate.Substring(6, 2) & " " & getMonthName(vchdate.Substring(4, 2)) & " " & vchdate.Substring(0, 4)
                    End Try

                    Dim getIndexvalforemp As Integer = Nothing
                    getIndexvalforemp = DGV_Voucher.Columns.Count
                    ' Payroll vouchers take their lines from
                    ' CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST pay-head allocations. All other
                    ' vouchers use ledger entries.
                    If LCase(vchtype) = LCase("payroll") Then
                        Dim startIndexvalforemp As Integer = Nothing

                        ' Rows from this index to the last row belong to the current payroll
                        ' voucher. Both the pay-head merge search and the Salary Payable sum
                        ' are limited to this range, so amounts from earlier vouchers are
                        ' never mixed in.
                        startIndexvalforemp = DGV_Voucher.RowCount
                        ' Everything for one payroll voucher runs inside this Try. A failure part
                        ' way through leaves the rows already added for that voucher in the grid,
                        ' and the loop moves on to the next voucher.
                        Try
                            Try
                                DGV_Voucher.Refresh()
                                ' ColumnCount is set to 7 before each Rows.Add. The columns
                                ' are 0 date, 1 ledger or pay head, 2 voucher type, 3 voucher
                                ' number, 4 negative amounts, 5 other amounts, 6 narration.
                                DGV_Voucher.ColumnCount = 7
                            Catch ex As Exception
                            End Try
                            ' The voucher's first row is added before any pay head is read. A
                            ' payroll voucher with no employee entries therefore still shows one
                            ' row holding only date, type and number.
                            DGV_Voucher.Rows.Add()
                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = formattedDate
                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = vchtype
                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = vchnumber
                            ' This always writes "", because vouchers with any narration were
                            ' skipped above.
                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(6).Value = narration

                            Dim xnList2 As XmlNodeList
                            ' The path is relative to this voucher, so only its own employee
                            ' entries are read, in document order.
                            xnList2 = node.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                            ' Counts employee entries. Zero marks the first employee, whose pay
                            ' heads are written directly rather than merged.
                            Dim firstpayheadAllocListInxv As Integer = 0
                            For Each node1 As XmlNode In xnList2
                                ' Only the first employee's pay heads each get their own row,
                                ' and the first of them fills the row already added for the
                                ' voucher. Employees after the first are merged by pay-head
                                ' name into those rows.
                                If firstpayheadAllocListInxv = 0 Then


                                    Dim xnList21 As XmlNodeList
                                    xnList21 = node1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim firstpayheadAllocListIn As Integer = 0
                                    ' ledname and ledamt are declared once per employee, not once
                                    ' per pay head. When PAYHEADNAME or AMOUNT is missing on a
                                    ' later pay head, the Try leaves the previous pay head's
                                    ' values in place, and they are written again.
                                    Dim ledname As String = ""
                                    Dim ledamt As String = ""
                                    For Each node2 As XmlNode In xnList21
                                        If firstpayheadAllocListIn = 0 Then

                                            Try
                                                ' Both reads share one Try. If only AMOUNT is
                                                ' missing, ledname is already updated but ledamt
                                                ' keeps its earlier value, which is "" for the first
                                                ' pay head.
                                                ledname = node2.SelectSingleNode("PAYHEADNAME").InnerText
                                                ledamt = node2.SelectSingleNode("AMOUNT").InnerText()
                                            Catch ex As Exception
                                            End Try

                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname
                                            ' A negative amount goes to column 4 and any other
                                            ' amount to column 5. With "=" present, only the
                                            ' text after the first "=" is kept. For example,
                                            ' "... = -₹ 1,500" becomes " 1,500", and the
                                            ' cleaning pass after the loop turns that into
                                            ' "1500".
                                            If ledamt.Contains("-") Then
                                                If ledamt.Contains("=") Then
                                                    Dim strArr() As String
                                                    ' Splitting on "=" gives the pieces between equals
                                                    ' signs, and index 1 is the text between the first
                                                    ' and second "=". An AMOUNT that contains "=" always
                                                    ' yields at least two pieces, so index 1 exists.
                                                    strArr = ledamt.Split(CChar("="))
                                                    ' Only the exact run of minus, rupee sign and space
                                                    ' is removed here. Any other leftover sign or symbol
                                                    ' is stripped later by the digit filter.
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                                Else
                                                    ' Without "=", every "-" is removed, so "-1500.00"
                                                    ' becomes "1500.00".
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt.Replace("-", "")
                                                End If

                                            Else
                                                If ledamt.Contains("=") Then
                                                    Dim strArr1() As String
                                                    strArr1 = ledamt.Split(CChar("="))
                                                    ' Credit text is cleaned by removing the rupee sign
                                                    ' with one space on each side. No minus appears
                                                    ' here, because this branch runs only for amounts
                                                    ' without one.
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")

                                                Else
                                                    ' A plain amount with no minus and no "=" is stored
                                                    ' exactly as received and left for the digit filter
                                                    ' after the loop.
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt

                                                End If
                                            End If

                                        Else
                                            Try

                                                DGV_Voucher.Refresh()
                                                DGV_Voucher.ColumnCount = 7
                                            Catch ex As Exception
                                            End Try
                                            ' Each pay head after the first gets a new row that
                                            ' repeats the voucher's date, type and number. Column
                                            ' 6 stays empty on these rows.
                                            DGV_Voucher.Rows.Add()
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = formattedDate
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = vchtype
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = vchnumber

                                            Try
                                                ledname = node2.SelectSingleNode("PAYHEADNAME").InnerText
                                                ledamt = node2.SelectSingleNode("AMOUNT").InnerText()
                                            Catch ex As Exception
                                            End Try
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname
                                            If ledamt.Contains("-") Then
                                                If ledamt.Contains("=") Then
                                                    Dim strArr() As String
                                                    strArr = ledamt.Split(CChar("="))
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt.Replace("-", "")
                                                End If

                                            Else
                                                If ledamt.Contains("=") Then
                                                    Dim strArr1() As String
                                                    strArr1 = ledamt.Split(CChar("="))
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")

                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt

                                                End If
                                            End If

                                        End If
                                        firstpayheadAllocListIn += 1
                                    Next


                                Else
                                    ' For the second and later employees, every pay head is either
                                    ' merged into an existing row of this voucher or appended as a
                                    ' new row. None of them reuses the pre-added row.
                                    Dim xnList21 As XmlNodeList
                                    xnList21 = node1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim firstpayheadAllocListIn As Integer = 0
                                    Dim ledname As String = ""
                                    Dim ledamt As String = ""
                                    For Each node2 As XmlNode In xnList21

                                        ' As in the first-employee branch, a missing PAYHEADNAME
                                        ' or AMOUNT keeps the values from this employee's previous
                                        ' pay head.
                                        Try
                                            ledname = node2.SelectSingleNode("PAYHEADNAME").InnerText
                                            ledamt = node2.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        ' rowexist and Rowexistindex are reset for every pay head,
                                        ' so a match found for one pay head never carries over to
                                        ' the next.
                                        Dim rowexist As Boolean = False
                                        Dim Rowexistindex As Integer = Nothing

                                        ' The search range ends at the current last row, so it
                                        ' includes rows appended for earlier pay heads of this
                                        ' same voucher. A pay head first seen on the second
                                        ' employee is therefore merged for the third and later
                                        ' employees.
                                        For columnCounter = startIndexvalforemp To DGV_Voucher.RowCount - 1
                                            ' The match is on the exact pay-head text in column
                                            ' 1, searched only within this voucher's rows. An
                                            ' unmatched name adds a new row further down.
                                            If DGV_Voucher.Rows(columnCounter).Cells(1).Value = ledname Then
                                                rowexist = True
                                                Rowexistindex = columnCounter
                                                Exit For

                                            Else
                                                rowexist = False

                                            End If
                                        Next
                                        ' When a row matches, the new amount is added into the
                                        ' column its own sign selects. This holds even if the
                                        ' matched row so far held its amount in the other column.
                                        If rowexist = True Then
                                            If ledamt.Contains("-") Then
                                                If ledamt.Contains("=") Then
                                                    Dim strArr() As String
                                                    strArr = ledamt.Split(CChar("="))
                                                    ' Merged amounts are added as Decimal, so any
                                                    ' decimal part is kept. A value that won't
                                                    ' convert throws to the Catch around this voucher.
                                                    ' That skips its remaining pay heads and the Salary
                                                    ' Payable row.
                                                    DGV_Voucher.Rows(Rowexistindex).Cells(4).Value = CType(DGV_Voucher.Rows(Rowexistindex).Cells(4).Value, Decimal) + CType(strArr(1).Replace("-₹ ", ""), Decimal)
                                                Else
                                                    ' CType turns an empty cell (Nothing) into 0, so
                                                    ' adding into a column the row hasn't used yet
                                                    ' starts a sum there. For example, a row holding
                                                    ' "1500" in column 4 plus a further "-500.00" gives
                                                    ' the Decimal 2000.00.
                                                    DGV_Voucher.Rows(Rowexistindex).Cells(4).Value = CType(DGV_Voucher.Rows(Rowexistindex).Cells(4).Value, Decimal) + CType(ledamt.Replace("-", ""), Decimal)
                                                End If

                                            Else
                                                If ledamt.Contains("=") Then
                                                    Dim strArr1() As String
                                                    strArr1 = ledamt.Split(CChar("="))
                                                    DGV_Voucher.Rows(Rowexistindex).Cells(5).Value = CType(DGV_Voucher.Rows(Rowexistindex).Cells(5).Value, Decimal) + CType(strArr1(1).Replace(" ₹ ", ""), Decimal)

                                                Else
                                                    ' Without "=", the whole AMOUNT text must convert to
                                                    ' Decimal as it stands. Text that won't convert
                                                    ' throws to the Catch around this voucher.
                                                    DGV_Voucher.Rows(Rowexistindex).Cells(5).Value = CType(DGV_Voucher.Rows(Rowexistindex).Cells(5).Value, Decimal) + CType(ledamt, Decimal)

                                                End If
                                            End If
                                        Else
                                            Try

                                                DGV_Voucher.Refresh()
                                                DGV_Voucher.ColumnCount = 7
                                            Catch ex As Exception
                                            End Try
                                            ' An unmatched pay head is appended at the end, still
                                            ' inside this voucher's range. Its amount is stored as
                                            ' text in the same way as the first employee's rows.
                                            DGV_Voucher.Rows.Add()
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = formattedDate
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = vchtype
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = vchnumber
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname
                                            If ledamt.Contains("-") Then
                                                If ledamt.Contains("=") Then
                                                    Dim strArr() As String
                                                    strArr = ledamt.Split(CChar("="))
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt.Replace("-", "")
                                                End If

                                            Else
                                                If ledamt.Contains("=") Then
                                                    Dim strArr1() As String
                                                    strArr1 = ledamt.Split(CChar("="))
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")

                                                Else
                                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt

                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                ' Employees are counted only after their pay heads are handled.
                                ' This keeps the first employee on the direct-write branch and
                                ' every later employee on the merge branch.
                                firstpayheadAllocListInxv += 1
                            Next

                            ' The balancing line is added only when none of this voucher's pay
                            ' heads is already named "Salary Payable". The comparison ignores
                            ' case.
                            Dim ischeckexist As Boolean = False
                            For columnCounter = startIndexvalforemp To DGV_Voucher.RowCount - 1

                                If LCase(DGV_Voucher.Rows(columnCounter).Cells(1).Value) = LCase("Salary Payable") Then
                                    ischeckexist = True
                                    Exit For
                                End If
                            Next
                            If ischeckexist = False Then
                                Try

                                    DGV_Voucher.Refresh()
                                    DGV_Voucher.ColumnCount = 7
                                Catch ex As Exception
                                End Try
                                DGV_Voucher.Rows.Add()
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = formattedDate
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = vchtype
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = vchnumber

                                ' Assigning Nothing to a Decimal gives 0, so both sums start from
                                ' zero.
                                Dim debitsum As Decimal = Nothing
                                Dim creditsum As Decimal = Nothing
                                ' Sums only this voucher's rows, including the blank row just
                                ' added. CDec turns an empty cell (Nothing) into 0. For
                                ' example, debits 50000 and credits 45000 give 5000 in the
                                ' credit column under Salary Payable.
                                For firstpayheadAllocListIn = startIndexvalforemp To DGV_Voucher.RowCount - 1
                                    debitsum = debitsum + CDec(DGV_Voucher.Rows(firstpayheadAllocListIn).Cells(4).Value)
                                    creditsum = creditsum + CDec(DGV_Voucher.Rows(firstpayheadAllocListIn).Cells(5).Value)
                                Next
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = "Salary Payable"
                                ' A negative difference is placed in the debit column as a
                                ' positive amount, so -5000 shows as 5000 in column 4.
                                If debitsum - creditsum >= 0 Then
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = debitsum - creditsum
                                Else
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = creditsum - debitsum
                                End If
                                ' A voucher whose pay heads already balance gets no Salary
                                ' Payable line. The row was added only to be summed over, so
                                ' it is removed again here.
                                If debitsum - creditsum = 0 Then
                                    DGV_Voucher.Rows.RemoveAt(DGV_Voucher.RowCount - 1)
                                End If
                            End If


                        Catch ex As Exception
                        End Try

                    Else
                        ' Non-payroll vouchers start with one row holding date, type, number
                        ' and narration. The ledger lines below fill it or add to it.
                        Try

                            DGV_Voucher.Refresh()
                            DGV_Voucher.ColumnCount = 7
                        Catch ex As Exception
                        End Try
                        DGV_Voucher.Rows.Add()
                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = formattedDate
                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = vchtype
                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = vchnumber
                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(6).Value = narration


                        Dim xnList2 As XmlNodeList
                        ' LEDGERENTRIES.LIST is read first. Its entries are written in document
                        ' order, one per row, with the same sign and "=" handling as pay heads.
                        xnList2 = node.SelectNodes("LEDGERENTRIES.LIST")
                        Dim firstpayheadAllocListInxy As Integer = 0
                        For Each node2 As XmlNode In xnList2
                            ' A single counter runs across LEDGERENTRIES, ALLLEDGERENTRIES and
                            ' the inventory accounting allocations. So only the voucher's very
                            ' first entry, from whichever list comes first, fills the
                            ' pre-added row; every later entry adds a row.
                            If firstpayheadAllocListInxy = 0 Then

                                ' Unlike the payroll branch, ledname and ledamt are declared
                                ' inside each pass. A missing LEDGERNAME or AMOUNT therefore
                                ' leaves that row's name and amount empty instead of repeating the
                                ' previous entry.
                                Dim ledname As String = ""
                                Dim ledamt As String = ""
                                Try
                                    ledname = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    ledamt = node2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname
                                If ledamt.Contains("-") Then
                                    If ledamt.Contains("=") Then
                                        Dim strArr() As String
                                        strArr = ledamt.Split(CChar("="))
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt.Replace("-", "")
                                    End If

                                Else
                                    If ledamt.Contains("=") Then
                                        Dim strArr1() As String
                                        strArr1 = ledamt.Split(CChar("="))
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt.Replace("-", "")
                                    End If


                                End If
                            Else
                                Try

                                    DGV_Voucher.Refresh()
                                    DGV_Voucher.ColumnCount = 7
                                Catch ex As Exception
                                End Try
                                DGV_Voucher.Rows.Add()
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = formattedDate
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = vchtype
                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = vchnumber

                                Dim ledname As String = ""
                                Dim ledamt As String = ""
                                Try
                                    ledname = node2.SelectSingleNode("LEDGERNAME").InnerText
                                    ledamt = node2.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try

                                DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname
                                If ledamt.Contains("-") Then
                                    If ledamt.Contains("=") Then
                                        Dim strArr() As String
                                        strArr = ledamt.Split(CChar("="))
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt.Replace("-", "")
                                    End If

                                Else
                                    If ledamt.Contains("=") Then
                                        Dim strArr1() As String
                                        strArr1 = ledamt.Split(CChar("="))
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")

                                    Else
                                        DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt.Replace("-", "")
                                    End If


                                End If

                            End If
                            firstpayheadAllocListInxy += 1
                        Next
                        ' ALLLEDGERENTRIES.LIST has its own Try, so an exception here ends only
                        ' this list for the voucher. The inventory allocations below are still
                        ' read.
                        Try
                            Dim xnList3 As XmlNodeList
                            xnList3 = node.SelectNodes("ALLLEDGERENTRIES.LIST")

                            For Each node2 As XmlNode In xnList3

                                ' The counter carries over from the LEDGERENTRIES loop. This
                                ' branch is taken only when that list was empty.
                                If firstpayheadAllocListInxy = 0 Then
                                    Dim ledname1 As String = ""
                                    Dim ledamt1 As String = ""
                                    Try
                                        ledname1 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        ledamt1 = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try

                                    ' This is reached only for the voucher's first entry overall,
                                    ' and it fills the row added before the LEDGERENTRIES loop.
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname1
                                    If ledamt1.Contains("-") Then
                                        If ledamt1.Contains("=") Then
                                            Dim strArr() As String
                                            strArr = ledamt1.Split(CChar("="))
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt1.Replace("-", "")
                                        End If

                                    Else
                                        If ledamt1.Contains("=") Then
                                            Dim strArr1() As String
                                            strArr1 = ledamt1.Split(CChar("="))
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt1.Replace("-", "")
                                        End If


                                    End If
                                Else
                                    Try

                                        DGV_Voucher.Refresh()
                                        DGV_Voucher.ColumnCount = 7
                                    Catch ex As Exception
                                    End Try
                                    DGV_Voucher.Rows.Add()
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = formattedDate
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = vchnumber

                                    Dim ledname1 As String = ""
                                    Dim ledamt1 As String = ""
                                    Try
                                        ledname1 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        ledamt1 = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname1
                                    If ledamt1.Contains("-") Then
                                        If ledamt1.Contains("=") Then
                                            Dim strArr() As String
                                            strArr = ledamt1.Split(CChar("="))
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt1.Replace("-", "")
                                        End If
                                    Else
                                        If ledamt1.Contains("=") Then
                                            Dim strArr1() As String
                                            strArr1 = ledamt1.Split(CChar("="))
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")

                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt1.Replace("-", "")
                                        End If
                                    End If
                                End If

                                ' The shared counter keeps rising here. The inventory loop below
                                ' therefore treats its entries as later ones whenever either list
                                ' above had any.
                                firstpayheadAllocListInxy += 1
                            Next
                        Catch ex As Exception
                        End Try

                        ' A voucher with none of the three lists keeps just the pre-added row,
                        ' with date, type, number and empty narration but no ledger or amount.
                        Try
                            Dim xnList4 As XmlNodeList
                            ' The path reaches through each inventory entry to its accounting
                            ' allocations, so an inventory entry without allocations adds no row.
                            xnList4 = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                            For Each node2 As XmlNode In xnList4

                                ' This is true only when both lists above were empty for this
                                ' voucher.
                                If firstpayheadAllocListInxy = 0 Then
                                    Dim ledname1 As String = ""
                                    Dim ledamt1 As String = ""
                                    Try
                                        ledname1 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        ledamt1 = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname1
                                    If ledamt1.Contains("-") Then
                                        If ledamt1.Contains("=") Then
                                            Dim strArr() As String
                                            strArr = ledamt1.Split(CChar("="))
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt1.Replace("-", "")
                                        End If
                                    Else
                                        If ledamt1.Contains("=") Then
                                            Dim strArr1() As String
                                            strArr1 = ledamt1.Split(CChar("="))
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt1.Replace("-", "")
                                        End If
                                    End If
                                Else
                                    Try

                                        DGV_Voucher.Refresh()
                                        DGV_Voucher.ColumnCount = 7
                                    Catch ex As Exception
                                    End Try
                                    DGV_Voucher.Rows.Add()
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(0).Value = formattedDate
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(2).Value = vchtype
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(3).Value = vchnumber

                                    Dim ledname1 As String = ""
                                    Dim ledamt1 As String = ""
                                    Try
                                        ledname1 = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        ledamt1 = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(1).Value = ledname1
                                    If ledamt1.Contains("-") Then
                                        If ledamt1.Contains("=") Then
                                            Dim strArr() As String
                                            strArr = ledamt1.Split(CChar("="))
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = strArr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(4).Value = ledamt1.Replace("-", "")
                                        End If
                                    Else
                                        If ledamt1.Contains("=") Then
                                            Dim strArr1() As String
                                            strArr1 = ledamt1.Split(CChar("="))
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = strArr1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Voucher.Rows(DGV_Voucher.RowCount - 1).Cells(5).Value = ledamt1.Replace("-", "")
                                        End If
                                    End If
                                End If

                                firstpayheadAllocListInxy += 1
                            Next
                        Catch ex As Exception
                        End Try

                    End If
                Next

            Catch ex As Exception
            End Try
            Dim rw As Integer = 0
            Dim cellvalue As String = Nothing

            Try
                ' Every amount cell ends as a string of digits and "." only. Signs, currency
                ' symbols, spaces, commas and any letters are removed, so " -₹ 1,500.00"
                ' becomes "1500.00".
                For rw = 0 To DGV_Voucher.Rows.Count - 1

                    ' Only cells that hold a value are cleaned. Cells left empty because the
                    ' amount went to the other column are skipped.
                    If DGV_Voucher.Rows(rw).Cells(4).Value IsNot Nothing Then

                        ' Merged amounts are Decimal objects, so ToString turns them back into
                        ' text before the minus is removed, and the cell holds a string again.
                        DGV_Voucher.Rows(rw).Cells(4).Value = DGV_Voucher.Rows(rw).Cells(4).Value.ToString().Replace("-", "")

                        '''''''''remove all special characters'''''''''

                        cellvalue = CType(DGV_Voucher.Rows(rw).Cells(4).Value, String)
                        ' "<> Nothing" is False for "" as well, so an empty cell is written
                        ' back unchanged.
                        If cellvalue <> Nothing Then

                            ' The loop walks the string as it was when the loop started, so
                            ' reassigning cellvalue inside it doesn't change what is iterated.
                            ' Replace drops every copy of a character the first time one is met,
                            ' so later copies find nothing left to remove.
                            For Each c As Char In cellvalue
                                Select Case c
                                    Case "."c, "0"c To "9"c

                                    Case Else
                                        cellvalue = cellvalue.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Voucher.Rows(rw).Cells(4).Value = cellvalue
                    End If

                    ' Column 5 gets no separate minus removal, but the filter drops "-" along with
                    ' every other non-digit.
                    If DGV_Voucher.Rows(rw).Cells(5).Value IsNot Nothing Then


                        cellvalue = CType(DGV_Voucher.Rows(rw).Cells(5).Value, String)
                        If cellvalue <> Nothing Then

                            For Each c As Char In cellvalue
                                Select Case c
                                    Case "."c, "0"c To "9"c

                                    Case Else
                                        cellvalue = cellvalue.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Voucher.Rows(rw).Cells(5).Value = cellvalue
                    End If

                Next
            Catch ex As Exception
            End Try

            ' These alignments affect only the grid on the form. The sheet gets its own alignment
            ' after pasting.
            DGV_Voucher.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Voucher.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is set before the row count check, so it holds this name on both the
            ' no-records path and the normal path.
            GFName = "VchWithNoNarration"
            ' An empty grid still gets a new sheet, which holds only "No Records Found". The
            ' method returns from inside this block, so the sheet formatting and the file
            ' deletion further down do not run.
            If DGV_Voucher.RowCount = 0 Then
                EndProgressBar()
                Try
                    Dim ws As Object

                    ' Worksheets.Add activates the new sheet. From here on, ActiveSheet refers
                    ' to it.
                    ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                    Dim sname As String = "VchWithNoNarration"
                    Try
                        ' If ListOfSheetNames or the rename throws, the sheet keeps the default
                        ' name Excel gave it, and the message is still written.
                        SheetFileName = ListOfSheetNames(sname)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    Catch ex As Exception
                    End Try

                    ' The whole sheet stays selected, so the Bold setting below applies to
                    ' every cell, not only A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    ' Selecting A1 collapses the whole-sheet selection made above.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Exit Sub
            End If

            Dim monthly As Object

            ' The new sheet goes right after the sheet that was active before the call, and it
            ' becomes active. Later steps reach it through ActiveSheet rather than through this
            ' variable.
            monthly = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim shtName As String = "VchWithNoNarration"
            Try
                ' tabname is set only on this path, and only when the naming steps before it
                ' succeed.
                SheetFileName = ListOfSheetNames(shtName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                tabname = SheetFileName & "$"
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Excel rows and columns count from 1 while grid columns count from 0, hence i + 1.
            For i = 0 To DGV_Voucher.Columns.Count - 1
                ' Row 1 gets the grid's header texts. The pasted data therefore starts at row
                ' 2.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Voucher.Columns(i).HeaderText.ToString
            Next
            Dim ar As New ArrayList
            Try
                For Each col As DataGridViewColumn In DGV_Voucher.Columns
                    If col.Tag = "N" Or col.Tag = "c" Or col.Tag = "D" Then
                        ar.Add(col.Index)
                    End If
                Next
            Catch ex As Exception
            End Try


            ' MyExcel and ws5, and ws7 below, all refer to the same newly added sheet.
            Dim MyExcel As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim ws5 As Object = MyExcel

            ws5.Range("A1", Type.Missing).EntireRow.Font.Bold = True

            ' Header text is left out of the copy because row 1 already holds it. Cells are
            ' copied as tab-separated Unicode text. The text replaces whatever is on the
            ' user's clipboard and is cleared after the paste.
            DGV_Voucher.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' GetClipboardContent copies only the selected cells, so the whole grid is selected
            ' first.
            DGV_Voucher.SelectAll()
            Dim dataObj As DataObject = DGV_Voucher.GetClipboardContent()
            ' UnicodeText keeps the rupee sign and other non-ASCII text in names intact. By this
            ' point the amount cells hold only digits and dots.
            Dim strString As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(strString, TextDataFormat.UnicodeText)
            Dim ws7 As Object = MyExcel
            ' The target spans ColumnCount columns and RowCount rows starting at A2. For
            ' example, 7 columns and 120 rows end on row 121.
            ws7.Range("A2:" & ConvertToLetter(DGV_Voucher.ColumnCount) & DGV_Voucher.RowCount + 1, Type.Missing).Select()

            ' Pasting tab-separated text into the selected range makes Excel split tabs into
            ' columns and line breaks into rows.
            ws7.Paste()
            Clipboard.Clear()
            ws7 = Nothing

            ' Later steps no longer use MyExcel and reach the sheet through ActiveSheet instead.
            releaseObject1(MyExcel)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Top and left alignment is set on the whole used range first. The column-specific and
            ' header settings that follow override parts of it.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes keeps the header row visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            ' Row 1 is centred and bold here. The same three settings are repeated at the end,
            ' after later column-wide alignments have changed it.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' Any column wider than 80 is capped at 80 and set to wrap, so long ledger names
            ' grow taller instead of wider.
            For jj = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Each column is selected so that its width can be read and set through Selection.
                ' The loop count comes from UsedRange, which here spans the header and pasted
                ' columns.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, jj + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jj + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, jj + 1).select()
            Next
            Try
                ' These whole-column alignments also change the header cells. Row 1 is centred
                ' again at the end for that reason.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                ' Columns D, E and F are right-aligned the same way as column A. In the grid's
                ' layout these are the voucher number and the two amount columns.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch ex As Exception
            End Try
            '________________Comma style_____________________________________________
            Try
                ' E and F hold grid columns 4 and 5, the two amount columns.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                ' This applies Excel's built-in Comma number format to both amount columns.
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            Try
                ' Removes the file that may have been written for the fallback parse, so a
                ' later run doesn't start from an old copy.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try
            Try
                ' Both calls take no argument and share one Try, so a failure in the first skips
                ' the second.
                HormoniseColName()

                HormoniseWorksheetName()

            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
            ' This comes after every column-wide alignment, including the one on column A just
            ' above. That way the header row keeps its centred, bold look.
            Globals.ThisAddIn.Application().ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' Any exception that escapes the nested handlers lands here, including Excel errors
            ' during pasting or formatting. The message shows its text.
            EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Screen updating and alerts are switched back on here only when an exception
            ' escapes the main block.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        ' This block runs after the outer Try on every path that doesn't return early, including
        ' after the error message above.
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter on the active sheet's data
            ' around A1. On the newly added sheet this turns it on.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

    End Sub

End Class
