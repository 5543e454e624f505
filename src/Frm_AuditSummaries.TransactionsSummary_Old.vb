' Builds a voucher export request for the date range picked on the form and reads the XML reply.
' Each voucher's ledger lines become rows of DGV_Display, with a name column, a debit column and a
' credit column. The grid is then copied to a new Excel worksheet and formatted there. Control
' runs in one pass: send the request and clean the reply, parse it (falling back to a file on disk
' when the text will not parse), fill the grid voucher by voucher, reduce the amount cells to
' plain digits, then either write a no-records sheet or paste the grid and filter out rows without
' amounts. Payroll vouchers are handled apart: pay heads are merged across employees and a
' balancing Salary Payable row is added. Excel alerts and screen updating are off while the Try
' runs and are restored in its Finally.
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.Text.RegularExpressions

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form
#Region "TransactionsSummary"

    ''' <summary>
    ''' Rows are appended to whatever DGV_Display already holds, because the grid is not cleared
    ''' here, and the export below copies every row in the grid. The code reads and writes cells 0,
    ''' 1 and 2 of each row, so the grid needs at least three columns: a name, a debit amount and a
    ''' credit amount.
    ''' </summary>
    Private Sub TransactionsSummary_Old()
        ' Both settings are switched back in the Finally at the end. That Finally also runs on the
        ' early Exit Sub paths inside the Try, so none of those paths leaves Excel silent or
        ' frozen.
        With Globals.ThisAddIn.Application
            .DisplayAlerts = False       'Stop displaying Compatibility Checker dialog box
            .ScreenUpdating = False
        End With
        ' The progress bar is started before the Try, and each exit below calls EndProgressBar
        ' before leaving: the two early exits, the no-records exit, the normal end and the outer
        ' Catch.
        STartProgressBar()
        Try
            Dim Response As String = Nothing
            RequestXML = Nothing
            Try
                ' The envelope asks for an XML export of a Voucher collection, limited by the From
                ' and To date pickers. Each date is written as day/month/year with no zero padding
                ' and is wrapped in quotes inside its element. The FETCH list names the voucher
                ' fields to return with each voucher.
                RequestXML = "<ENVELOPE>" & _
                           "<HEADER>" & _
                            "<VERSION>1</VERSION>" & _
                            "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                            "<TYPE>Collection</TYPE>" & _
                            "<ID>List of All Sales Vouchers</ID>" & _
                            "</HEADER>" & _
                            "<BODY>" & _
                            "<DESC>" & _
                                "<STATICVARIABLES>" & _
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                    "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE>" & _
                                    "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE>" & _
                            "</STATICVARIABLES>" & _
                                "<TDL>" & _
                                    "<TDLMESSAGE>" & _
                                        "<COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                                            "<TYPE>Voucher</TYPE>" & _
                                            "<FETCH>" & _
                                                "ADDRESS.LIST," & _
                                                "DATE," & _
                                                "PARTYNAME," & _
                                                "LEDGERENTRIES.LIST," & _
                                                "Narration," & _
                                                "NARRATION," & _
                                                "INSTRUMENTNUMBER," & _
                                                "REFERENCE," & _
                                                "ENTEREDBY" & _
                                            "</FETCH>" & _
                                        "</COLLECTION>" & _
                                    "</TDLMESSAGE>" & _
                                "</TDL>" & _
                            "</DESC>" & _
                            "</BODY>" & _
                            "</ENVELOPE>"
                Response = Nothing
                ' Any exception from building the request or from this call lands in the Catch
                ' below. That Catch closes the progress bar, shows the message and leaves the
                ' method, with the Finally restoring the Excel settings.
                Response = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply text. This Try only matters
                    ' when the reply is Nothing, because Replace on a null string throws and the
                    ' empty Catch lets the method carry on.
                    Response = Response.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            EndProgressBar()
            STartProgressBar()
            ' In Visual Basic a String compared to Nothing with = is also True for an empty
            ' string. So both a null reply and an empty reply end the method here, with nothing
            ' written to Excel and the Finally still running.
            If Response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim myInput As String
                myInput = Response
                ' Encoded carriage returns, line feeds and &quot; entities are removed from the
                ' raw text, so no field keeps a line break or a quote mark.
                Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled) ' strip carriage   return line feed  variations of "&quot;"
                myInput = rgx.Replace(myInput, "")
                Response = myInput
            Catch ex As Exception

            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before the text is parsed.
                Response = Response.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As New Xml.XmlDocument
                Try
                    ' The reply is parsed from memory first. If that throws, GetNewXMLFile is
                    ' given the reply and the document is loaded instead from test_Db.XML under
                    ' pfFolderPath. If this second load also throws, the empty Catch of the
                    ' enclosing Try skips all voucher processing and the grid keeps only the rows
                    ' it had before.
                    doc.Load(New IO.StringReader(Response))
                Catch ex As Exception
                    GetNewXMLFile(Response)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End Try
                ' Each VOUCHER element under /ENVELOPE/BODY/DATA/COLLECTION becomes one block of
                ' consecutive grid rows. This whole loop sits inside a single Try, so an exception
                ' that is not caught within a voucher's own handling stops the loop for that
                ' voucher and for every voucher after it.
                Dim totalnodes1 As Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                For Each node As Xml.XmlNode In totalnodes1
                    Dim Vtype As String = ""
                    ' A voucher with no VOUCHERTYPENAME child makes InnerText throw here. That
                    ' exception is caught only by the Try around the whole loop, so it ends
                    ' processing of all remaining vouchers.
                    Vtype = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Dim _COLCOUNT As Integer = DGV_Display.Columns.Count
                    ' Payroll vouchers are matched without regard to case. Every other voucher
                    ' type goes to the ledger-entry branch further down.
                    If LCase(Vtype) = (LCase("payroll")) Then
                        ' EmployeeDR is the row count before this voucher adds anything. The name
                        ' search and the sums below therefore cover only this voucher's rows, from
                        ' index EmployeeDR to the last row.
                        Dim EmployeeDR As Integer = DGV_Display.RowCount
                        'employee count
                        Try
                            Try
                                DGV_Display.Refresh()
                            Catch ex As Exception

                            End Try
                            ' One blank row is added up front. The first pay head of the first
                            ' employee writes into this row, and every later pay head either adds
                            ' its own row or merges into an existing one.
                            DGV_Display.Rows.Add()
                            Dim totalnodes As Xml.XmlNodeList = node.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST") 'Employee(s)
                            Dim i As Integer = 0
                            For Each node1 As Xml.XmlNode In totalnodes
                                ' Only the first employee's pay heads are written row after row
                                ' without a search. Every later employee goes through the name
                                ' lookup in the Else branch.
                                If i = 0 Then

                                    Dim totalnodes11 As Xml.XmlNodeList = node1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim j As Integer = 0
                                    ' ledger and amount are declared outside the loop. If a lookup
                                    ' throws, the swallowed error leaves the previous pay head's
                                    ' values in place, and those values are written again for this
                                    ' pay head.
                                    Dim ledger As String = ""
                                    Dim amount As String = ""
                                    For Each node11 As Xml.XmlNode In totalnodes11
                                        If j = 0 Then
                                            Try
                                                ledger = node11.SelectSingleNode("PAYHEADNAME").InnerText
                                                amount = node11.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledger
                                            ' The sign picks the column: a value containing '-'
                                            ' goes to the debit cell (index 1) without its sign,
                                            ' and any other value goes to the credit cell (index
                                            ' 2). When the value contains '=', only the text after
                                            ' the first '=' is kept and the currency prefix is
                                            ' stripped. For example, '-2500.00' puts 2500.00 in
                                            ' the debit cell, while 'A= ₹ 300' splits to ' ₹ 300'
                                            ' and leaves 300 in the credit cell. The '-' test
                                            ' looks at the whole value, including any text before
                                            ' the '='.
                                            If amount.Contains("-") Then
                                                If amount.Contains("=") Then
                                                    Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = amount.Replace("-", "")
                                                End If
                                            Else

                                                If amount.Contains("=") Then
                                                    Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = amount
                                                End If
                                            End If

                                        Else
                                            ' Each later pay head of the first employee gets a
                                            ' fresh row, which is filled by the same sign and '='
                                            ' rule as the first.
                                            Try
                                                DGV_Display.Refresh()
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows.Add()


                                            Try
                                                ledger = node11.SelectSingleNode("PAYHEADNAME").InnerText
                                                amount = node11.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledger
                                            If amount.Contains("-") Then
                                                If amount.Contains("=") Then
                                                    Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = amount.Replace("-", "")
                                                End If
                                            Else

                                                If amount.Contains("=") Then
                                                    Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = amount
                                                End If
                                            End If

                                        End If

                                        j = j + 1
                                    Next
                                Else

                                    ' For every employee after the first, each pay head is looked
                                    ' up by name among this voucher's rows. A match adds the
                                    ' amount to that row's existing cell; a miss adds a new row,
                                    ' filled as for the first employee.
                                    Dim totalnodes11 As Xml.XmlNodeList = node1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim j As Integer = 0
                                    Dim ledger As String = ""
                                    Dim amount As String = ""
                                    For Each node11 As Xml.XmlNode In totalnodes11


                                        Try
                                            ledger = node11.SelectSingleNode("PAYHEADNAME").InnerText
                                            amount = node11.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                        Catch ex As Exception
                                        End Try
                                        Dim isExist As Boolean = False
                                        Dim DGI As Integer = 0
                                        ' The search stops at the first row whose name cell equals
                                        ' the pay head name, and DGI keeps that row's index.
                                        ' isExist ends True only when the loop leaves through Exit
                                        ' For.
                                        For h As Integer = EmployeeDR To DGV_Display.RowCount - 1
                                            If DGV_Display.Rows(h).Cells(0).Value = ledger Then
                                                isExist = True
                                                DGI = h
                                                Exit For
                                            Else
                                                isExist = False
                                            End If
                                        Next
                                        If isExist = True Then
                                            If amount.Contains("-") Then
                                                If amount.Contains("=") Then
                                                    Dim Str() As String = amount.Split("=")
                                                    ' Later employees add into the existing pay head
                                                    ' row; CDec keeps each operand's fractional part
                                                    ' before adding, so a running total keeps the
                                                    ' fractional amounts.
                                                    DGV_Display.Rows(DGI).Cells(1).Value = CDec(DGV_Display.Rows(DGI).Cells(1).Value) + CDec(Str(1).Replace("-₹ ", ""))

                                                Else
                                                    ' CDec of an empty cell gives 0, so a pay head seen
                                                    ' before only as a credit still takes its first
                                                    ' debit here. For example, a debit cell holding
                                                    ' '1200.00' plus a new amount of '-300' gives 1500.
                                                    ' After the merge the cell holds a Decimal rather
                                                    ' than text.
                                                    DGV_Display.Rows(DGI).Cells(1).Value = CDec(DGV_Display.Rows(DGI).Cells(1).Value) + CDec(amount.Replace("-", ""))

                                                End If
                                            Else

                                                If amount.Contains("=") Then
                                                    Dim Str() As String = amount.Split("=")
                                                    ' Credits merge into the credit cell the same way. A
                                                    ' value without '=' is converted as it stands, since
                                                    ' it carries no sign to strip.
                                                    DGV_Display.Rows(DGI).Cells(2).Value = CDec(DGV_Display.Rows(DGI).Cells(2).Value) + CDec(Str(1).Replace(" ₹ ", ""))

                                                Else
                                                    DGV_Display.Rows(DGI).Cells(2).Value = CDec(DGV_Display.Rows(DGI).Cells(2).Value) + CDec(amount)

                                                End If

                                            End If
                                        Else


                                            Try
                                                DGV_Display.Refresh()
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows.Add()
                                            ' A pay head first met on a later employee starts its
                                            ' own row, filled by the same sign and '=' rule.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledger
                                            If amount.Contains("-") Then
                                                If amount.Contains("=") Then
                                                    Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = amount.Replace("-", "")
                                                End If
                                            Else

                                                If amount.Contains("=") Then
                                                    Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = amount
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                i = i + 1
                            Next
                            ' The Salary Payable row is added only when none of this voucher's
                            ' rows already carries that name. The comparison ignores case.
                            Dim isExistSalPayable As Boolean = False
                            For h As Integer = EmployeeDR To DGV_Display.RowCount - 1
                                If LCase(DGV_Display.Rows(h).Cells(0).Value) = LCase("Salary Payable") Then
                                    isExistSalPayable = True
                                    Exit For
                                End If
                            Next
                            ' Both sums start at 0, because a Decimal set to Nothing is zero.
                            If isExistSalPayable = False Then
                                Try
                                    DGV_Display.Refresh()
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows.Add()
                                Dim Debit As Decimal = Nothing
                                Dim Credit As Decimal = Nothing
                                ' The sums run over every row of this voucher, including the row
                                ' just added, whose empty cells add 0 under late-bound conversion.
                                ' Text amounts such as '1500.00' are converted to Decimal on the
                                ' way. A cell that cannot be read as a number throws, and this
                                ' voucher's Catch then leaves the added row without a name or
                                ' amounts.
                                For roww As Integer = EmployeeDR To DGV_Display.RowCount - 1
                                    Debit = Decimal.Add(Debit, DGV_Display.Rows(roww).Cells(1).Value)
                                    Credit = Decimal.Add(Credit, DGV_Display.Rows(roww).Cells(2).Value)
                                Next
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = "Salary Payable"
                                ' The balancing line goes in the credit column as debit minus
                                ' credit, or in the debit column as credit minus debit when credits
                                ' are larger, e.g. pay head debits of 30000 and credits of 5000
                                ' give a Salary Payable of 25000.
                                If Debit - Credit >= 0 Then
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = Debit - Credit
                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = Credit - Debit
                                End If
                                ' When debits and credits are equal, no balancing line is needed
                                ' and the row just added is removed again.
                                If (Debit - Credit = 0) Then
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
                        ' Non-payroll vouchers get one blank row here. The counter j is not reset
                        ' between the three lists below, so only the first entry found across
                        ' LEDGERENTRIES, ALLLEDGERENTRIES and the inventory allocations, taken in
                        ' that order, fills this row. Every later entry adds a row of its own. If
                        ' none of the three lists has entries, the blank row stays empty.
                        DGV_Display.Rows.Add()

                        Dim totalnodes11 As Xml.XmlNodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                        Dim j As Integer = 0
                        For Each node11 As Xml.XmlNode In totalnodes11
                            ' Ledger entries take their name from LEDGERNAME and are placed by the
                            ' same sign and '=' rule used for pay heads. On the credit side, a
                            ' value without '=' contains no '-', so its Replace leaves it
                            ' unchanged.
                            If j = 0 Then
                                Dim ledger As String = ""
                                Dim amount As String = ""

                                Try
                                    ledger = node11.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = node11.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledger
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = amount.Replace("-", "")
                                    End If
                                Else
                                    If amount.Contains("=") Then
                                        Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = amount.Replace("-", "")

                                    End If
                                End If
                            Else
                                Try
                                    DGV_Display.Refresh()
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows.Add()
                                Dim ledger As String = ""
                                Dim amount As String = ""

                                Try
                                    ledger = node11.SelectSingleNode("LEDGERNAME").InnerText
                                    amount = node11.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                Catch ex As Exception
                                End Try

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledger
                                If amount.Contains("-") Then
                                    If amount.Contains("=") Then
                                        Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = amount.Replace("-", "")
                                    End If
                                Else

                                    If amount.Contains("=") Then
                                        Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                    Else

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = amount.Replace("-", "")

                                    End If
                                End If
                            End If

                            j = j + 1
                        Next


                        'AllLedgerEntries.LIST
                        Try
                            Dim totalnodes111 As Xml.XmlNodeList = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each node111 As Xml.XmlNode In totalnodes111
                                ' j carries over from the ledger-entry loop above, so this branch
                                ' runs only when the voucher had no LEDGERENTRIES entries.
                                If j = 0 Then
                                    Dim INSTRUMENTNUMBER As String = ""
                                    Try
                                        INSTRUMENTNUMBER = node111.SelectSingleNode("BANKALLOCATIONS.LIST/INSTRUMENTNUMBER").InnerText
                                    Catch ex As Exception
                                    End Try

                                    Dim ledgerName As String = ""
                                    Dim amount As String = ""
                                    Try
                                        ledgerName = node111.SelectSingleNode("LEDGERNAME").InnerText
                                        amount = node111.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                    Catch ex As Exception
                                    End Try
                                    ' When this branch runs, the last row is still the voucher's
                                    ' blank row from above, so the first entry of this list fills
                                    ' it.
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledgerName
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = amount.Replace("-", "")
                                        End If
                                    Else

                                        If amount.Contains("=") Then
                                            Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                        Else

                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = amount.Replace("-", "")
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_Display.Refresh()
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows.Add()

                                    Dim ledgerName As String = ""
                                    Dim amount As String = ""
                                    Try
                                        ledgerName = node111.SelectSingleNode("LEDGERNAME").InnerText
                                        amount = node111.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ledgerName
                                    If amount.Contains("-") Then
                                        If amount.Contains("=") Then
                                            Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = amount.Replace("-", "")
                                        End If
                                    Else

                                        If amount.Contains("=") Then
                                            Dim str() As String = amount.Split("=") ' str(1) = Your splitted amount.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = amount.Replace("-", "")
                                        End If
                                    End If
                                End If
                                j = j + 1
                            Next
                        Catch ex As Exception
                        End Try

                        Try
                            ' Inventory accounting allocations supply a ledger name and an amount
                            ' in the same way as ledger entries; item and QTY hold those two
                            ' values. They are placed by the same sign and '=' rule.
                            Dim totalnodes11a As Xml.XmlNodeList = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST") '  /ENVELOPE/BODY/DATA/COLLECTION/VOUCHER/ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST
                            For Each node11 As Xml.XmlNode In totalnodes11a
                                ' j is still counting from both earlier lists, so this first-row
                                ' branch is taken only when both of those lists were empty.
                                If j = 0 Then
                                    Dim item As String = ""
                                    Dim QTY As String = ""
                                    Try
                                        item = node11.SelectSingleNode("LEDGERNAME").InnerText
                                        QTY = node11.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                    Catch ex As Exception

                                    End Try

                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = item

                                    If QTY.Contains("-") Then
                                        If QTY.Contains("=") Then
                                            Dim str() As String = QTY.Split("=") ' str(1) = Your splitted amount.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = QTY.Replace("-", "")
                                        End If
                                    Else

                                        If QTY.Contains("=") Then
                                            Dim str() As String = QTY.Split("=") ' str(1) = Your splitted amount.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = QTY.Replace("-", "")
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_Display.Refresh()
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows.Add()
                                    Dim item As String = ""
                                    Dim QTY As String = ""

                                    Try
                                        item = node11.SelectSingleNode("LEDGERNAME").InnerText
                                        QTY = node11.SelectSingleNode("AMOUNT").InnerText 'AMOUNT
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = item

                                    If QTY.Contains("-") Then
                                        If QTY.Contains("=") Then
                                            Dim str() As String = QTY.Split("=") ' str(1) = Your splitted amount.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = str(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = QTY.Replace("-", "")
                                        End If
                                    Else

                                        If QTY.Contains("=") Then
                                            Dim str() As String = QTY.Split("=") ' str(1) = Your splitted amount.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = str(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = QTY.Replace("-", "")
                                        End If
                                    End If
                                End If


                                j = j + 1
                            Next
                        Catch ex As Exception

                        End Try

                    End If
                Next
            Catch ex As Exception

            End Try
            Try
                ' Every amount cell is reduced to plain numeric text. The debit cell loses its
                ' '-', then every character other than digits and '.'. For example, '1,250.50'
                ' becomes '1250.50', and a cell with no digits becomes an empty string. Decimal
                ' values left by the payroll merges are turned into text at this point.
                For i As Integer = 0 To DGV_Display.Rows.Count - 1
                    If DGV_Display.Rows(i).Cells(1).Value IsNot Nothing Then
                        DGV_Display.Rows(i).Cells(1).Value = DGV_Display.Rows(i).Cells(1).Value.ToString.Replace("-", "")
                        Dim s As String = DGV_Display.Rows(i).Cells(1).Value
                        If s <> Nothing Then
                            ' keep only the digits and the decimal point
                            For Each c As Char In s
                                ' The For Each walks the string as it was when the loop started,
                                ' so reassigning s inside the loop does not disturb the walk. Each
                                ' Replace removes every copy of the character at once.
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        s = s.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(1).Value = s
                    End If

                    ' The credit cell gets the same filter without the separate '-' step, because
                    ' the filter drops '-' as well.
                    If DGV_Display.Rows(i).Cells(2).Value IsNot Nothing Then
                        Dim s As String = DGV_Display.Rows(i).Cells(2).Value
                        If s <> Nothing Then
                            ' keep only the digits and the decimal point
                            For Each c As Char In s
                                Select Case c
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        s = s.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(2).Value = s
                    End If
                Next
            Catch ex As Exception

            End Try

            ' This alignment affects only the grid on the form. Excel receives the values as text
            ' through the clipboard, so its columns are aligned separately further down.
            DGV_Display.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            GFName = "DayBook"
            'Checking if DGV_Display doesn't have rows----
            If DGV_Display.RowCount = 0 Then
                ' Worksheets.Add with the active sheet as its second argument places the new sheet
                ' after the active one. The new sheet becomes active, and the ActiveSheet calls
                ' below rely on that.
                Dim oldSheetC As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim MasterSheetName As String = "TransactionSummary"

                Try

                    Dim SheetFileName As String = ListOfSheetNames(MasterSheetName)
                    ' The sheet is named 'Vch_' followed by the value ListOfSheetNames returns for
                    ' the TransactionSummary name.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' When every step here succeeds, the method leaves at Exit Sub below and the
                    ' Finally still restores the Excel settings. If any step in this Try throws,
                    ' the method instead falls through to the column style and filter steps after
                    ' the If.
                    EndProgressBar()
                    If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                        System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                    End If
                    Exit Sub
                Catch ex As Exception
                End Try
            Else
                ' The placement is the same as on the no-records path: a new sheet after the
                ' active one, which becomes the active sheet and is renamed next.
                Dim Str As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim MasterSheetName1 As String = "TransactionSummary"

                Try

                    SheetFileName = ListOfSheetNames(MasterSheetName1)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                    tabname = SheetFileName & "$"

                Catch ex As Exception
                End Try
                ' Deleted_ShtName records the active sheet's name. That sheet is the new one
                ' whether or not the rename above succeeded.
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Try
                    ' Delimiters runs while the new sheet is active. A failure in it is ignored
                    ' and the export continues.
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 gets each grid column's header text, starting from column A, so the pasted
                ' data below begins on row 2.
                For Count = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Count + 1) = DGV_Display.Columns(Count).HeaderText.ToString()
                Next
                Dim isDateType As New ArrayList()
                Try


                    For Each dgvc As DataGridViewColumn In DGV_Display.Columns
                        'If the column is a date column or a number column then we will mark it as datetype
                        If dgvc.Tag = "N" Or dgvc.Tag = "c" Or dgvc.Tag = "D" Then
                            isDateType.Add(dgvc.Index)
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' Missing.Value stands in for the omitted second argument of Range, so
                ' .Range("A1", ExcelTemplate) means cell A1 alone, and its whole row is made bold.
                Dim ExcelSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim ExcelTemplate As Object = Missing.Value
                With ExcelSheet
                    .Range("A1", ExcelTemplate).EntireRow.Font.Bold = True


                    ' The grid is copied without headers as Unicode text, with one line per row
                    ' and cells separated by tabs, and that text is placed on the Windows
                    ' clipboard. This replaces whatever the user had on the clipboard, and
                    ' Clipboard.Clear empties it after the paste.
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    DGV_Display.SelectAll()
                    Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                    Dim dataText = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataText, TextDataFormat.UnicodeText)
                    ' The paste target starts at A2 and ends in the grid's last column on row
                    ' RowCount + 1, so 40 grid rows fill sheet rows 2 to 41 below the header.
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), ExcelTemplate).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(ExcelSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                ' The whole used range is set to top and left alignment first. The header row and
                ' the amount columns are aligned again by later steps, which override this
                ' setting.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' ledger names break onto several lines instead of widening the sheet.
                For h = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).select()
                Next

                Try
                    ' Column A is selected from A2 and right-aligned, which replaces the left
                    ' alignment given to it a few steps above.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception
                End Try

            End If
            Try
                ' These two steps run on both paths: columns B and C get the Comma number style
                ' and right alignment. On the no-records path they are reached only when its Try
                ' failed before Exit Sub.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try
            Try
                ' UsedRange.Address gives an absolute range such as $A$1:$C$50. The part after ':'
                ' with its '$' signs removed, here C50, becomes the bottom-right corner for the
                ' row deletion below.
                Dim r As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim aStr() As String
                Dim str1 As String
                Try
                    ' Column B (field 2) is filtered for blank cells; if Excel rejects that call,
                    ' the fallback filter matches blank or '-'. Column C (field 3) is filtered for
                    ' blank or '-', with a blank-only fallback. Together the two filters leave
                    ' showing the data rows that have neither a debit amount nor a credit amount.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(r & "").AutoFilter(Field:=2, Criteria1:="=")
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Range(r & "").AutoFilter(Field:=2, Criteria1:="=-", [Operator]:=XlAutoFilterOperator.xlOr, Criteria2:="=")

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range(r & "").AutoFilter(Field:=3, Criteria1:="=-", [Operator]:=XlAutoFilterOperator.xlOr, Criteria2:="=")
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Range(r & "").AutoFilter(Field:=3, Criteria1:="=")
                End Try

                aStr = r.Split(":")
                str1 = aStr(1).ToString
                str1 = str1.Replace("$", "")

                ' The rows from A2 to that corner are deleted as whole rows while the filters are
                ' on. Selection.AutoFilter on A1 then switches the filter off. A single-cell used
                ' range has no ':' in its address, so aStr(1) throws and the Catch skips both the
                ' deletion and the switch-off.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & str1 & "").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Delete()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            Try
                ' test_Db.XML is written by GetNewXMLFile only on the parse fallback near the top.
                ' It is removed here if present, which covers the filled-grid path and the
                ' no-records path when that path's Try failed.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()
            ' The header row is centred and made bold once more, after the filter and deletion
            ' steps have run.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
        Catch ex As Exception
            ' Any exception not handled by the inner Try blocks ends up here. The progress bar is
            ' closed and the message shown, while the grid and any sheet already added are left as
            ' they are.
            EndProgressBar()
            MessageBox.Show("Error: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' This block runs on every exit from the Try, including the early Exit Sub paths. Only
            ' an exception thrown by the statements above the Try, which switch these settings off
            ' and start the progress bar, skips the restore.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            With Globals.ThisAddIn.Application
                .DisplayAlerts = True
            End With
        End Try
    End Sub
#End Region
End Class
