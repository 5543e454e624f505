' Sends the request held in GlobalVariable1.AIXMLRequest, cleans the text of the reply, parses it
' as XML and appends rows to DGV_Display for each voucher entry. The reply string is first
' stripped of characters that break parsing. If XmlDocument still rejects it, GetNewXMLFile writes
' a line-filtered copy to test_Db.XML under pfFolderPath, which ReadXMLResponse then loads and
' deletes at the end. Payroll vouchers add one row per pay head and merge later employees' amounts
' into it; other vouchers add one row per ledger line. A final pass keeps only digits and dots in
' the two amount columns. Each step writes to the newest grid row through RowCount - 1, so every
' cell write has to follow its Rows.Add.
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports WINCER_GRD
Imports WINCER_PF
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports System.Xml
Imports WINCER_Tab.CustomTabControl


Partial Public Class Frm_AIAgent4TallyReports
    Inherits Form


    'XML
    Private Sub ReadXMLResponse()

        ' Two progress bars are used, one around the request and one around parsing. The early
        ' exits below call EndProgressBar before they leave.
        GlobalVariable1.STartProgressBar()

        ' This outer Catch swallows any error. A failure partway through leaves whatever rows were
        ' already added in the grid.
        Try
            Dim Response As String = Nothing
            ' RequestXML is cleared and then set from AIXMLRequest before the request call below,
            ' so it never carries text from an earlier run into this one.
            GlobalVariable1.RequestXML = Nothing

            GlobalVariable1.StartProgressBar1() 'start progress bar
            Try
                GlobalVariable1.RequestXML = GlobalVariable1.AIXMLRequest
                Response = Nothing
                ' The reply comes back as one string. Only an exception from this call reaches the
                ' Catch below, because the two cleanup steps after it swallow their own errors.
                Response = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" is removed from the reply. If Response is Nothing, Replace throws,
                    ' the empty Catch keeps it Nothing, and the emptiness check further down ends
                    ' the method.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace takes no arguments here and any value it returns is unused. It
                    ' runs again after this block.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The request failed. The progress bar is closed, the message is shown, and Excel
                ' screen updating is turned back on before returning, so the grid is left
                ' untouched.
                GlobalVariable1.EndProgressBar() 'END progress bar
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End Try

            Try
                ' This runs whether or not the call inside the request block succeeded, because
                ' that earlier call swallows its own exception.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            ' The request bar is replaced by a fresh one for the parsing and grid-filling phase.
            GlobalVariable1.EndProgressBar() 'END progress bar
            GlobalVariable1.STartProgressBar()

            ' A VB "=" comparison treats Nothing and "" as equal, so an empty reply also ends the
            ' method here.
            If Response = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = Response
                ' Encoded line breaks, &quot; and &#4; are removed before parsing. XML 1.0 allows
                ' no character reference to U+0004, so leaving &#4; in would make Load fail.
                Dim entityRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;|&#4;", RegexOptions.Compiled)
                ' All matches are replaced with nothing. Quotation marks written as &quot;
                ' therefore disappear from names and narrations shown in the grid.
                Dim result As String = entityRegex.Replace(input, "")
                Response = result
            Catch ex As Exception

            End Try
            Try
                ' A raw U+0005 control character is not a legal character in an XML 1.0 document.
                ' It is turned into a space so Load does not reject the whole reply.
                Response = Response.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim doc As XmlDocument = New XmlDocument()
                ' With no resolver, Load does not fetch external resources such as a DTD named in
                ' the reply.
                doc.XmlResolver = Nothing
                Try
                    ' If parsing the string fails, GetNewXMLFile writes a copy without UDF: and
                    ' CLASSNAME lines, and that file is loaded instead. If that load also fails,
                    ' the Catch at the end of this block skips every voucher, but the cleanup pass
                    ' and file delete still run.
                    doc.Load(New StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    doc.Load(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End Try

                ' This is an absolute path from the root. Vouchers placed anywhere else are
                ' ignored, and an empty result leaves the loop with nothing to do.
                Dim nodes = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                ' Each voucher starts at least one new grid row. This method never clears
                ' DGV_Display, so the rows are added after whatever the grid already holds.
                For Each node As XmlNode In nodes
                    Dim Vch_Date As String = ""
                    Dim Vch_type As String = ""
                    Dim Vch_Number As String = ""
                    Dim Vch_partyName As String = ""
                    Dim Vch_Narration As String = Nothing
                    Dim Fomatted_Date As String = Nothing

                    ' These three reads share one Try. If DATE is missing, SelectSingleNode
                    ' returns Nothing, InnerText throws, and both type and number stay empty.
                    Try
                        Vch_Date = node.SelectSingleNode("DATE").InnerText
                        Vch_type = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' The skip uses an exact, case-sensitive match, so "attendance" in
                            ' lower case is still processed. The payroll test below uses LCase and
                            ' ignores case.
                            If Vch_type = "Attendance" Then
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try

                        Vch_Number = node.SelectSingleNode("VOUCHERNUMBER").InnerText


                    Catch ex As Exception

                    End Try

                    Try
                        Vch_partyName = node.SelectSingleNode("PARTYNAME").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        ' A missing NARRATION leaves the value Nothing, so the narration cell
                        ' stays empty.
                        Vch_Narration = node.SelectSingleNode("NARRATION").InnerText
                        ' InnerText has already decoded character references. This Replace only
                        ' removes text that literally reads &#13;&#10; after decoding.
                        Vch_Narration = Vch_Narration.Replace("&#13;&#10;", "")
                    Catch ex As Exception

                    End Try

                    Try
                        ' For an eight-character yyyyMMdd value, characters 7-8 are the day, 5-6
                        ' the month passed to getMonthName, and 1-4 the year, giving "day
                        ' month-name year". The Try and its Catch build the same string. CDate's
                        ' culture-dependent parse of dd/MM/yyyy only decides which of the two
                        ' paths builds it.
                        If Vch_Date IsNot Nothing AndAlso Vch_Date <> "" Then
                            Fomatted_Date = CDate(Vch_Date.Substring(6, 2) + "/" + Vch_Date.Substring(4, 2) + "/" + Vch_Date.Substring(0, 4))

                            Fomatted_Date = Vch_Date.Substring(6, 2) + " " + getMonthName(Vch_Date.Substring(4, 2)) + " " + Vch_Date.Substring(0, 4)
                        End If

                    Catch ex As Exception
                        ' A DATE shorter than eight characters
                        ' makes this line throw as well. That exception escapes the voucher loop,
                        ' so all remaining vouchers are skipped at the outer Catch.
                        Fomatted_Date = Vch_Date.Substring(6, 2) + " " + getMonthName(Vch_Date.Substring(4, 2)) + " " + Vch_Date.Substring(0, 4)
                    End Try


                    Dim GridEntryData_Row As Integer = DGV_Display.Columns.Count

                    ' Payroll is matched without regard to case. Every other voucher type, apart
                    ' from the skipped Attendance, takes the ledger branch further down.
                    If LCase(Vch_type) = LCase("payroll") Then
                        ' This is the index of the first row this voucher will add. Example: a
                        ' grid holding 10 rows gives 10. The pay-head merge search and the Salary
                        ' Payable totals start at this index, so they never touch rows from
                        ' earlier vouchers.
                        Dim vch_RowCount As Integer = DGV_Display.RowCount

                        Try

                            Try
                                DGV_Display.Refresh()
                            Catch ex As Exception

                            End Try
                            ' This row is shared by the first pay head of the first employee. It
                            ' is the only row of the voucher that carries the narration.
                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Fomatted_Date
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_type
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_Number
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vch_Narration
                            ' Employee entries are processed in document order. The first employee
                            ' lays out one row per pay head; later employees are merged into those
                            ' rows.
                            Dim nodes1 = node.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                            Dim i As Integer = 0
                            For Each node1 As XmlNode In nodes1
                                ' The first employee's first pay head fills the row added above.
                                ' Each further pay head of that employee gets its own row.
                                If i = 0 Then 'For Carry Forward Node Logic
                                    Dim Vch_Entries = node1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim p As Integer = 0
                                    Dim Vch_Payhead As String = ""
                                    Dim Vch_Amount As String = ""

                                    For Each Vch_Entry As XmlNode In Vch_Entries
                                        If p = 0 Then
                                            Try
                                                ' Both values are declared outside the entry loop.
                                                ' If PAYHEADNAME or AMOUNT is missing, the values
                                                ' read for the previous entry are written again.
                                                Vch_Payhead = Vch_Entry.SelectSingleNode("PAYHEADNAME").InnerText
                                                Vch_Amount = Vch_Entry.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Payhead

                                            ' Amounts containing "-" go to column 4 and the rest
                                            ' to column 5. Example: "-1500.00" becomes 1500.00 in
                                            ' column 4, and "1500.00" goes to column 5 as is. With
                                            ' "=", only the text between the first and second "="
                                            ' is kept. Any leftover symbol or space is removed by
                                            ' the digit-only pass at the end.
                                            If Vch_Amount.Contains("-") Then
                                                If Vch_Amount.Contains("=") Then
                                                    Dim str1 = Vch_Amount.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                                End If
                                            Else
                                                If Vch_Amount.Contains("=") Then
                                                    Dim str1 = Vch_Amount.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount
                                                End If
                                            End If
                                        Else
                                            'Beg of New Row if node contains multiple records
                                            Try
                                                DGV_Display.Refresh()
                                            Catch ex As Exception

                                            End Try
                                            ' Follow-up rows repeat date, type and number but
                                            ' leave the narration cell empty.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Fomatted_Date
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_type
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_Number

                                            Try
                                                Vch_Payhead = Vch_Entry.SelectSingleNode("PAYHEADNAME").InnerText
                                                Vch_Amount = Vch_Entry.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Payhead

                                            If Vch_Amount.Contains("-") Then
                                                If Vch_Amount.Contains("=") Then
                                                    Dim str1 = Vch_Amount.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                                End If
                                            Else
                                                If Vch_Amount.Contains("=") Then
                                                    Dim str1 = Vch_Amount.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount
                                                End If
                                            End If
                                        End If
                                        p = p + 1
                                    Next
                                Else 'If records not to carry forward or to add entry logic
                                    Dim Vch_Entries = node1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim p As Integer = 0
                                    Dim Vch_Payhead As String = ""
                                    Dim Vch_Amount As String = ""
                                    For Each Vch_Entry As XmlNode In Vch_Entries
                                        Try
                                            Vch_Payhead = Vch_Entry.SelectSingleNode("PAYHEADNAME").InnerText
                                            Vch_Amount = Vch_Entry.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try

                                        Dim Payhead_exist As Boolean = False
                                        Dim Payhead_Row As Integer = 0
                                        ' This scans only this voucher's rows and stops at the
                                        ' first match. The cell Object is compared to the string
                                        ' as text. Example: rows for Basic and PF from the first
                                        ' employee make a second employee's Basic add into the
                                        ' Basic row, while a new head such as Bonus gets its own
                                        ' row.
                                        For q As Integer = vch_RowCount To DGV_Display.RowCount - 1
                                            If DGV_Display.Rows(q).Cells(1).Value = Vch_Payhead Then
                                                Payhead_exist = True
                                                Payhead_Row = q
                                                Exit For
                                            Else
                                                Payhead_exist = False
                                            End If
                                        Next

                                        If Payhead_exist = True Then
                                            If Vch_Amount.Contains("-") Then
                                                If Vch_Amount.Contains("=") Then
                                                    Dim str1 = Vch_Amount.Split("=")
                                                    ' Both the stored and the incoming amount go through
                                                    ' CDec, so merged totals keep their paise: 1500.50
                                                    ' plus 200 becomes 1700.50. Text CDec cannot convert
                                                    ' throws to the payroll Catch below. That Catch
                                                    ' drops the rest of this voucher's entries and its
                                                    ' Salary Payable step.
                                                    DGV_Display.Rows(Payhead_Row).Cells(4).Value = CDec(DGV_Display.Rows(Payhead_Row).Cells(4).Value) + CDec(str1(1).Replace("-₹ ", ""))
                                                Else
                                                    DGV_Display.Rows(Payhead_Row).Cells(4).Value = CDec(DGV_Display.Rows(Payhead_Row).Cells(4).Value) + CDec(Vch_Amount.Replace("-", ""))
                                                End If
                                            Else
                                                If Vch_Amount.Contains("=") Then
                                                    Dim str1 = Vch_Amount.Split("=")
                                                    DGV_Display.Rows(Payhead_Row).Cells(5).Value = CDec(DGV_Display.Rows(Payhead_Row).Cells(5).Value) + CDec(str1(1).Replace(" ₹ ", ""))
                                                Else
                                                    DGV_Display.Rows(Payhead_Row).Cells(5).Value = CDec(DGV_Display.Rows(Payhead_Row).Cells(5).Value) + CDec(Vch_Amount)
                                                End If
                                            End If
                                        Else
                                            'Beg of New Row if node contains multiple records
                                            Try
                                                DGV_Display.Refresh()
                                            Catch ex As Exception

                                            End Try
                                            ' A pay head first met on a later employee gets a row
                                            ' of its own, so pay heads stay one row each within
                                            ' the voucher.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Fomatted_Date
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_type
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_Number

                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Payhead

                                            If Vch_Amount.Contains("-") Then
                                                If Vch_Amount.Contains("=") Then
                                                    Dim str1 = Vch_Amount.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                                End If
                                            Else
                                                If Vch_Amount.Contains("=") Then
                                                    Dim str1 = Vch_Amount.Split("=")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount
                                                End If
                                            End If
                                        End If

                                    Next
                                End If
                                ' The counter moves on after each employee, so only the first
                                ' employee takes the layout branch above.
                                i = i + 1
                            Next
                            'If Node is group, show amount+ Salary Payable
                            Dim Add As Boolean = False
                            ' If any row of this voucher already has the pay head Salary Payable,
                            ' ignoring case, no balancing row is added.
                            For q As Integer = vch_RowCount To DGV_Display.RowCount - 1
                                If LCase(DGV_Display.Rows(q).Cells(1).Value) = LCase("Salary Payable") Then
                                    Add = True
                                    Exit For
                                End If
                            Next

                            If Add = False Then

                                Try
                                    DGV_Display.Refresh()
                                Catch ex As Exception

                                End Try
                                ' A balancing row is added for the difference between this
                                ' voucher's two amount columns.
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Fomatted_Date
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_type
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_Number

                                Dim Deduction As Decimal = 0
                                Dim Payment As Decimal = 0
                                ' The sum includes the row just added. Its amount cells are still
                                ' Nothing, and CDec(Nothing) is 0, so it adds nothing. Cell text
                                ' that CDec cannot convert throws to the payroll Catch, and no
                                ' balancing row is written.
                                For q As Integer = vch_RowCount To DGV_Display.RowCount - 1
                                    Deduction = Deduction + CDec(DGV_Display.Rows(q).Cells(4).Value)
                                    Payment = Payment + CDec(DGV_Display.Rows(q).Cells(5).Value)
                                Next

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = "Salary Payable"

                                ' A negative difference is written as a positive debit in column
                                ' 4, as the cleanup pass further down strips "-" from the amounts.
                                If Deduction - Payment < 0 Then
                                    ' Example: column 4 totals 2000 and column 5 totals 15000,
                                    ' giving 13000 in column 4. With the totals the other way
                                    ' round, 13000 goes to column 5.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Payment - Deduction
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Deduction - Payment
                                End If


                                If Deduction - Payment = 0 Then
                                    ' Equal totals need no balancing line, so the row just added
                                    ' is removed again.
                                    DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                End If

                            End If

                        Catch ex As Exception

                        End Try

                    Else

                        Try
                            DGV_Display.Refresh()
                        Catch ex As Exception

                        End Try
                        ' This first row carries the narration and takes the voucher's first
                        ' ledger line from whichever of the three lists below has one.
                        DGV_Display.Rows.Add()
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Fomatted_Date
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_type
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_Number
                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = Vch_Narration

                        ' The counter i is shared with the ALLLEDGERENTRIES and inventory loops
                        ' that follow. Only the very first entry across all three lists fills this
                        ' row; every later entry gets a new row.
                        Dim nodes1 = node.SelectNodes("LEDGERENTRIES.LIST")
                        Dim i As Integer = 0


                        For Each node1 As XmlNode In nodes1
                            If i = 0 Then
                                Dim Vch_Ledger As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    Vch_Ledger = node1.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Ledger
                                ' This uses the same sign and "=" handling as the payroll rows.
                                ' The minus-free branch still strips "-", although no "-" can be
                                ' present there.
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim str1 = Vch_Amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim str1 = Vch_Amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount.Replace("-", "")
                                    End If
                                End If

                            Else
                                'Beg of New Row if node contains multiple records

                                Try
                                    DGV_Display.Refresh()
                                Catch ex As Exception

                                End Try
                                ' Follow-up ledger rows repeat date, type and number but leave the
                                ' narration cell empty.
                                DGV_Display.Rows.Add()
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Fomatted_Date
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_type
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_Number

                                Dim Vch_Ledger As String = ""
                                Dim Vch_Amount As String = ""
                                Try
                                    Vch_Ledger = node1.SelectSingleNode("LEDGERNAME").InnerText
                                    Vch_Amount = node1.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try


                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Ledger
                                If Vch_Amount.Contains("-") Then
                                    If Vch_Amount.Contains("=") Then
                                        Dim str1 = Vch_Amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                    End If
                                Else
                                    If Vch_Amount.Contains("=") Then
                                        Dim str1 = Vch_Amount.Split("=")
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount.Replace("-", "")
                                    End If
                                End If

                            End If
                            i = i + 1
                        Next
                        Try
                            ' Entries under ALLLEDGERENTRIES.LIST are handled like those under
                            ' LEDGERENTRIES.LIST. A voucher with entries in both lists gets rows
                            ' for both.
                            Dim nodes2 = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each node2 As XmlNode In nodes2
                                ' This is true only if LEDGERENTRIES.LIST had no entries. In that
                                ' case the first entry here fills the voucher's first row.
                                If i = 0 Then
                                    Dim Vch_Ledger As String = ""
                                    Dim Vch_Amount As String = ""
                                    Try
                                        Vch_Ledger = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Vch_Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Ledger
                                    If Vch_Amount.Contains("-") Then
                                        If Vch_Amount.Contains("=") Then
                                            Dim str1 = Vch_Amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Vch_Amount.Contains("=") Then
                                            Dim str1 = Vch_Amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount.Replace("-", "")
                                        End If
                                    End If

                                Else
                                    'Beg of New Row if node contains multiple records

                                    Try
                                        DGV_Display.Refresh()
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Fomatted_Date
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_type
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_Number

                                    Dim Vch_Ledger As String = ""
                                    Dim Vch_Amount As String = ""
                                    Try
                                        Vch_Ledger = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Vch_Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Ledger
                                    If Vch_Amount.Contains("-") Then
                                        If Vch_Amount.Contains("=") Then
                                            Dim str1 = Vch_Amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Vch_Amount.Contains("=") Then
                                            Dim str1 = Vch_Amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount.Replace("-", "")
                                        End If
                                    End If

                                End If
                                i = i + 1
                            Next

                        Catch ex As Exception

                        End Try

                        Try
                            ' Ledger allocations inside inventory entries are read last. They fill
                            ' the first row only if neither ledger list had an entry. A voucher
                            ' with no entries in any of the three lists keeps a single row with
                            ' only date, type, number and narration.
                            Dim nodes2 = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each node2 As XmlNode In nodes2
                                If i = 0 Then
                                    Dim Vch_Ledger As String = ""
                                    Dim Vch_Amount As String = ""
                                    Try
                                        Vch_Ledger = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Vch_Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Ledger
                                    If Vch_Amount.Contains("-") Then
                                        If Vch_Amount.Contains("=") Then
                                            Dim str1 = Vch_Amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Vch_Amount.Contains("=") Then
                                            Dim str1 = Vch_Amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount.Replace("-", "")
                                        End If
                                    End If

                                Else
                                    'Beg of New Row if node contains multiple records

                                    Try
                                        DGV_Display.Refresh()
                                    Catch ex As Exception

                                    End Try
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = Fomatted_Date
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Vch_type
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = Vch_Number

                                    Dim Vch_Ledger As String = ""
                                    Dim Vch_Amount As String = ""
                                    Try
                                        Vch_Ledger = node2.SelectSingleNode("LEDGERNAME").InnerText
                                        Vch_Amount = node2.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Vch_Ledger
                                    If Vch_Amount.Contains("-") Then
                                        If Vch_Amount.Contains("=") Then
                                            Dim str1 = Vch_Amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = str1(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Vch_Amount.Replace("-", "")
                                        End If
                                    Else
                                        If Vch_Amount.Contains("=") Then
                                            Dim str1 = Vch_Amount.Split("=")
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = str1(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Vch_Amount.Replace("-", "")
                                        End If
                                    End If

                                End If
                                i = i + 1
                            Next

                        Catch ex As Exception

                        End Try
                    End If

                Next

            Catch ex As Exception

            End Try


            Try

                ' This pass covers every grid row, including rows from before this call. Column 4
                ' loses its minus signs, then both amount columns keep only digits and dots.
                ' Example: "₹ 1,500.00" becomes "1500.00".
                For i As Integer = 0 To DGV_Display.Rows.Count - 1
                    If DGV_Display.Rows(i).Cells(4).Value IsNot Nothing Then
                        DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString().Replace("-", "")

                        Dim result As String = CStr(DGV_Display.Rows(i).Cells(4).Value)
                        ' An empty string counts as Nothing here, so it skips the filter and is
                        ' written back unchanged.
                        If result <> Nothing Then

                            ' The loop walks the string as it was before the loop. Each Replace
                            ' removes every occurrence of that character from the working copy, so
                            ' repeated characters are dropped on the first pass.
                            For Each c As Char In result
                                If Not "0123456789.".Contains(c) Then result = result.Replace(c, String.Empty)
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(4).Value = result

                    End If

                    If DGV_Display.Rows(i).Cells(5).Value IsNot Nothing Then
                        ' Column 5 gets the same digit-and-dot filter. A minus sign here would
                        ' also be dropped, because "-" is not in the allowed set.
                        Dim resultc5 As String = CStr(DGV_Display.Rows(i).Cells(5).Value)
                        If resultc5 <> Nothing Then

                            For Each c As Char In resultc5
                                If Not "0123456789.".Contains(c) Then resultc5 = resultc5.Replace(c, String.Empty)
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(5).Value = resultc5


                    End If

                Next
            Catch ex As Exception

            End Try

            ' The amount columns hold number text, so they are right-aligned.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' The sheet name is set only after the grid is filled, and only when no earlier exit
            ' or outer Catch has ended the method.
            SheetName2Display = "DayBookTrans"
            GlobalVariable1.EndProgressBar()

            Try
                ' The temporary file is deleted whether or not the parsing fallback created it in
                ' this run.
                If File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                    File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Writes XmlStr to test_Db.XML under pfFolderPath, leaving out every line that contains a UDF:
    ''' tag or CLASSNAME. ReadXMLResponse loads that file when the raw string fails to parse.
    ''' Elements with a UDF: prefix need a namespace declaration before XmlDocument accepts them,
    ''' and dropping these lines removes that case. The filter works on whole lines, so other
    ''' elements sharing such a line are lost too. Any error, such as a missing folder, is
    ''' swallowed, and the caller's load of the file then fails.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Any file left from an earlier run is removed before the new copy is written.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' String separators are tried in array order at each position, so a CR LF pair counts
            ' as one break instead of leaving an empty line between the two characters.
            Dim Arr() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            ' A List is used so lines can be removed in place.
            Dim XmlList As New List(Of String)(Arr)

            ' Walking from the end means RemoveAt only shifts lines already checked. Example:
            ' removing index 5 leaves indexes 0 to 4 where they were.
            For lst As Integer = XmlList.Count - 1 To 0 Step -1
                If XmlList(lst).Contains("<UDF:") = True Or XmlList(lst).Contains("</UDF:") = True Then
                    XmlList.RemoveAt(lst)
                ElseIf XmlList(lst).Contains("CLASSNAME") = True Or XmlList(lst).Contains("/CLASSNAME") = True Then
                    XmlList.RemoveAt(lst)
                End If
            Next

            ' Each remaining line is written with a line break, so the file holds the filtered
            ' reply in its original order.
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", XmlList)


        Catch ex As Exception

        End Try
    End Sub
End Class
