' Turns an exported voucher collection into a formatted worksheet. The request text goes into
' GlobalVariable1.RequestXML, the response string is stripped of encoded line breaks and quotes,
' and its VOUCHER nodes are walked one by one. Each kept voucher adds rows to DGV_Display_old by
' either a payroll path or a ledger path, with cost-centre layout chosen by
' GlobalVariable1.DB_DisplayResults. The grid's amount columns are cleaned, the grid is pasted
' through the clipboard into a new sheet, and the sheet is formatted, pruned or filled by layout,
' and renamed. GFName, Validate_ShtName and tabname are shared fields this method sets.
Imports System.IO
Imports System.Data.OleDb
Imports System.Net.Mail
Imports PRISAREX_GRD
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop.Excel
Imports System.Web.Script.Serialization
Imports System.Web
Imports Newtonsoft.Json
Imports System.Xml.Serialization
Imports Mixpanel

Partial Public Class Frm_ValidateTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the day-book sheet. It sends the export request, parses the returned vouchers,
    ''' and keeps those matching Validate_VchType. It appends one grid row per ledger, pay-head
    ''' or allocation line to DGV_Display_old, then pastes the grid into a new worksheet after
    ''' the active one. Rows are appended to whatever DGV_Display_old already holds. Grid
    ''' columns are: 0 date, 1 ledger or pay head, 2 voucher type, 3 voucher number, 4
    ''' minus-signed amount, 5 unsigned amount, 6 party, 7 narration, 8 onward cost-centre
    ''' allocations.
    ''' </summary>
    Public Sub Accounting_Transaction()
        ' The bar started here covers the request; it is ended at each early exit and restarted
        ' before the response is parsed.
        STartProgressBar()
        Try
            ' Resp stays Nothing unless the request call returns, and the empty check further down
            ' relies on that.
            Dim Resp As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                ' The collection's TYPE is Voucher, so the response holds every voucher
                ' whatever the collection's name says. The voucher-type choice is applied only
                ' while parsing.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>List of All Sales Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""List of All Sales Vouchers"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><TYPE>Voucher</TYPE><FETCH>ADDRESS.LIST,DATE,PARTYNAME,LEDGERENTRIES.LIST,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Try
                    ' A copy of the request text goes into gReSecFld; a failure here is ignored
                    ' and the request still goes out.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                Resp = Nothing
                ' The whole response arrives as one string. An exception from this call skips the
                ' HttpReplace call below and goes to the Catch.
                Resp = Response_TallyRequest()
                Try
                    ' HttpReplace runs here and again just after this block; errors from either
                    ' call are ignored.
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any failure while sending the request ends the run after this message, with
                ' no sheet created.
                EndProgressBar()
                ' Only the request call can reach this Catch, since the gReSecFld copy and
                ' HttpReplace have their own empty Catch blocks.
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The request bar is ended and a new one started before the response is checked and
            ' parsed.
            EndProgressBar()
            STartProgressBar()
            ' An empty response ends the run without a message.
            If Resp = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                ' If this step throws, Resp keeps the raw response and parsing goes on with it.
                Dim ResData As String = Resp
                ' Encoded line breaks and &quot; entities are removed before parsing.
                ' Multi-line narrations therefore join without a separator, and quote
                ' characters vanish from all text.
                Dim replaceRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' Example: "A&quot;B Ltd" becomes "AB Ltd"; the entity is gone before the XML
                ' parser could have turned it into a quote.
                Dim newstring As String = replaceRegex.Replace(ResData, "")
                Resp = newstring
            Catch ex As Exception
            End Try
            Try
                Dim XML_Document As New XmlDocument()
                Try
                    XML_Document.Load(New System.IO.StringReader(Resp))
                Catch ex As Exception
                    ' When the response string will not parse, GetNewXMLFile writes a file
                    ' under the user's folder and that file is loaded instead. The same path
                    ' is deleted near the end of the run.
                    GetNewXMLFile(Resp)
                    ' If this file also fails to load, the exception reaches the outer Catch,
                    ' which shows the voucher-reading error and ends the run.
                    XML_Document.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End Try
                ' Absolute path: only VOUCHER nodes directly under
                ' ENVELOPE/BODY/DATA/COLLECTION are read.
                Dim nodelist As XmlNodeList = XML_Document.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                ' Every field below is declared inside the loop, so nothing read for one voucher
                ' carries into the next.
                For Each VOUC As XmlNode In nodelist
                    Dim VCHDate As String = ""
                    Dim VCHType As String = ""
                    Dim VCHNo As String = ""
                    Dim VCHPartyName As String = ""
                    Dim VCHNarration As String = Nothing
                    Dim VCHDate1 As String = Nothing
                    Dim Category As String = Nothing
                    Dim CostCenter As String = Nothing
                    Dim Amount As String = Nothing
                    Dim IsVCHOptional As String = "NO"
                    Try
                        ' If DATE or VOUCHERTYPENAME is missing, the exception jumps past the
                        ' type filter, so the voucher is kept whatever type was chosen.
                        VCHDate = VOUC.SelectSingleNode("DATE").InnerText
                        ' VCHType also drives the payroll test below and fills column 2 of every
                        ' row of this voucher.
                        VCHType = VOUC.SelectSingleNode("VOUCHERTYPENAME").InnerText
                        Try
                            ' Matching is by substring of the voucher type name, so any type
                            ' whose name contains the word is included. Example: "Sales
                            ' Return" passes the "Sales Vouchers" choice. A selection not
                            ' listed here applies no filter.
                            If GlobalVariable1.Validate_VchType = "All VchType" Then
                            ElseIf GlobalVariable1.Validate_VchType = "Sales Vouchers" Then
                                ' Continue For leaves the Try and moves on to the next voucher
                                ' without running the Catch.
                                If VCHType.Contains("Sales") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Validate_VchType = "Purchase Vouchers" Then
                                If VCHType.Contains("Purchase") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Validate_VchType = "Journal Vouchers" Then
                                If VCHType.Contains("Journal") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Validate_VchType = "Payment Vouchers" Then
                                If VCHType.Contains("Payment") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Validate_VchType = "Receipt Vouchers" Then
                                If VCHType.Contains("Receipt") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Validate_VchType = "Contra Vouchers" Then
                                If VCHType.Contains("Contra") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Validate_VchType = "CreditNote" Then
                                ' The selection value is "CreditNote", while the type name must
                                ' contain "Credit Note", with the space; the same holds for
                                ' DebitNote below.
                                If VCHType.Contains("Credit Note") Then
                                Else
                                    Continue For
                                End If
                            ElseIf GlobalVariable1.Validate_VchType = "DebitNote" Then
                                If VCHType.Contains("Debit Note") Then
                                Else
                                    Continue For
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                        ' If VOUCHERNUMBER or ISOPTIONAL is missing, the rest of this block is
                        ' skipped and VCHNo keeps whatever was read so far.
                        VCHNo = VOUC.SelectSingleNode("VOUCHERNUMBER").InnerText
                        IsVCHOptional = VOUC.SelectSingleNode("ISOPTIONAL").InnerText
                        ' Optional vouchers stay in the list but are marked in the number
                        ' column. Example: "12" becomes "(Optional)12".
                        If LCase(IsVCHOptional) = LCase("Yes") Then
                            VCHNo = "(Optional)" & VCHNo
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        ' A missing PARTYNAME leaves VCHPartyName as "", so the party cells of
                        ' this voucher stay blank.
                        VCHPartyName = VOUC.SelectSingleNode("PARTYNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' A missing NARRATION leaves VCHNarration as Nothing and the narration
                        ' cell empty.
                        VCHNarration = VOUC.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ' DATE is read as yyyyMMdd. Characters 6-7 give the day, 4-5 the month
                        ' and 0-3 the year. Both this branch and the Catch produce "day
                        ' month-name year", so the CDate result is never kept.
                        If VCHDate IsNot Nothing AndAlso Not VCHDate = "" Then
                            VCHDate1 = CDate(VCHDate.Substring(6, 2) & "/" & VCHDate.Substring(4, 2) & "/" & VCHDate.Substring(0, 4))
                            VCHDate1 = VCHDate.Substring(6, 2) & " " & getMonthName(VCHDate.Substring(4, 2)) & " " & VCHDate.Substring(0, 4)
                        End If
                    Catch ex As Exception
                        ' A DATE shorter than eight characters makes this line throw as well; that
                        ' exception escapes to the outer Catch, which shows the voucher-reading
                        ' error and stops the run.
                        VCHDate1 = VCHDate.Substring(6, 2) & " " & getMonthName(VCHDate.Substring(4, 2)) & " " & VCHDate.Substring(0, 4)
                    End Try
                    Dim beforebuild As Integer = DGV_Display_old.Columns.Count
                    ' Only a voucher type named exactly "payroll" (case-insensitive) takes the
                    ' employee and pay-head path. Every other type takes the ledger path
                    ' below.
                    If LCase(VCHType) = LCase("payroll") Then
                        ' i1 is the index of this voucher's first row. It bounds both the
                        ' pay-head merge search and the Salary Payable total.
                        Dim i1 As Integer = DGV_Display_old.RowCount
                        Try
                            Try
                                DGV_Display_old.Refresh()
                                ' ColumnCount must be at least 20 before cells 0-19 are
                                ' addressed on a new row. Setting it before every Rows.Add
                                ' keeps that true whatever column count the grid started with.
                                DGV_Display_old.ColumnCount = 20
                            Catch ex As Exception
                            End Try
                            ' Payroll rows carry date, type and number only; party and narration
                            ' columns stay empty on this path.
                            DGV_Display_old.Rows.Add()
                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VCHDate1
                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(2).Value = VCHType
                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(3).Value = VCHNo
                            ' The relative path collects employee entries under every category
                            ' entry of the voucher, and CtrCATLST counts employees across all of
                            ' them.
                            Dim SourceNode As XmlNodeList = VOUC.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                            Dim CtrCATLST = 0
                            For Each SrcNode As XmlNode In SourceNode
                                ' Pay heads of the first employee each get their own row. Pay
                                ' heads of later employees are added into a matching row where
                                ' one exists.
                                If CtrCATLST = 0 Then
                                    Dim subNode As XmlNodeList = SrcNode.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim ctrSubNode As Integer = 0
                                    ' PAYHEADNAME and PAYAMOUNT are declared once per employee, so
                                    ' a pay head whose read fails keeps the previous pay head's
                                    ' name or amount; for the first pay head they stay "".
                                    Dim PAYHEADNAME = ""
                                    Dim PAYAMOUNT = ""
                                    For Each susbrcNode As XmlNode In subNode
                                        ' The first pay head fills the row added above the
                                        ' loop, and each further one adds a row.
                                        If ctrSubNode = 0 Then
                                            Try
                                                PAYHEADNAME = susbrcNode.SelectSingleNode("PAYHEADNAME").InnerText
                                                PAYAMOUNT = susbrcNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = PAYHEADNAME
                                            ' A value containing "-" goes to column 4 with the
                                            ' minus removed; any other value goes to column 5.
                                            ' Example: "-500.00" gives 500.00 in column 4, and
                                            ' "1200.00" gives 1200.00 in column 5. If the read
                                            ' above failed, the empty string lands in column 5.
                                            If PAYAMOUNT.Contains("-") Then
                                                If PAYAMOUNT.Contains("=") Then
                                                    ' With "=" present, only the text after the first
                                                    ' "=" is kept, with the rupee-sign prefix removed.
                                                    ' Example: "x = -₹ 800" keeps "800".
                                                    Dim x As String() = PAYAMOUNT.Split("=")
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                                Else
                                                    ' Replace removes every "-" in the text. Example:
                                                    ' "-1500.50" becomes "1500.50".
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = PAYAMOUNT.Replace("-", "")
                                                End If
                                            Else
                                                If PAYAMOUNT.Contains("=") Then
                                                    Dim x As String() = PAYAMOUNT.Split("=")
                                                    ' Example: "x = ₹ 1200" splits to " ₹ 1200", and
                                                    ' removing " ₹ " leaves "1200". On the minus side "
                                                    ' -₹ 800" leaves " 800", whose space the digit-only
                                                    ' cleanup after parsing removes.
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                                Else
                                                    ' A positive amount without "=" is copied as it
                                                    ' stands, spaces or letters included, until the
                                                    ' cleanup after parsing.
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = PAYAMOUNT
                                                End If
                                            End If
                                        Else
                                            Try
                                                DGV_Display_old.Refresh()
                                                DGV_Display_old.ColumnCount = 20
                                            Catch ex As Exception
                                            End Try
                                            ' Each further pay head of the first employee gets its
                                            ' own row, with date, type and number repeated.
                                            DGV_Display_old.Rows.Add()
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VCHDate1
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(2).Value = VCHType
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(3).Value = VCHNo
                                            Try
                                                PAYHEADNAME = susbrcNode.SelectSingleNode("PAYHEADNAME").InnerText
                                                PAYAMOUNT = susbrcNode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = PAYHEADNAME
                                            If PAYAMOUNT.Contains("-") Then
                                                If PAYAMOUNT.Contains("=") Then
                                                    Dim x As String() = PAYAMOUNT.Split("=")
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = PAYAMOUNT.Replace("-", "")
                                                End If
                                            Else
                                                If PAYAMOUNT.Contains("=") Then
                                                    Dim x As String() = PAYAMOUNT.Split("=")
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = PAYAMOUNT
                                                End If
                                            End If
                                        End If
                                        ctrSubNode = ctrSubNode + 1
                                    Next
                                Else
                                    ' Later employees use the same per-employee reads, with the
                                    ' same carry-over of a name or amount after a failed read.
                                    Dim subNode As XmlNodeList = SrcNode.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                    Dim ctrSubNode As Integer = 0
                                    Dim PAYHEADNAME = ""
                                    Dim PAYAMOUNT = ""
                                    For Each susbrcNode As XmlNode In subNode
                                        Try
                                            PAYHEADNAME = susbrcNode.SelectSingleNode("PAYHEADNAME").InnerText
                                            PAYAMOUNT = susbrcNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        ' exists and ctrRW are reset for each pay head, so a match
                                        ' found for one pay head does not carry into the next.
                                        Dim exists As Boolean = False
                                        Dim ctrRW As Integer = 0
                                        ' Only rows added for this voucher, from i1 on, are
                                        ' searched. A pay head repeated by a later employee
                                        ' therefore merges into this voucher's row, never into
                                        ' an earlier voucher's.
                                        For j1 As Integer = i1 To DGV_Display_old.RowCount - 1
                                            If DGV_Display_old.Rows(j1).Cells(1).Value = PAYHEADNAME Then
                                                exists = True
                                                ctrRW = j1
                                                Exit For
                                            Else
                                                exists = False
                                            End If
                                        Next
                                        If exists = True Then
                                            ' Signs can mix: if the matched row holds its amount
                                            ' in column 5 and this amount is negative, column 4
                                            ' starts from an empty cell read as 0, and the row
                                            ' ends with values in both columns.
                                            If PAYAMOUNT.Contains("-") Then
                                                If PAYAMOUNT.Contains("=") Then
                                                    Dim x As String() = PAYAMOUNT.Split("=")
                                                    ' CDec keeps each side's fractional part, so
                                                    ' 1500.50 stays 1500.50 in the merged total. An empty
                                                    ' cell converts to 0. Example: Basic 1000 for the
                                                    ' first employee and 1200 for the second give one
                                                    ' Basic row of 2200.
                                                    DGV_Display_old.Rows(ctrRW).Cells(4).Value = CDec(DGV_Display_old.Rows(ctrRW).Cells(4).Value) + CDec(x(1).Replace("-₹ ", ""))
                                                Else
                                                    ' After a merge the cell holds a Decimal rather than
                                                    ' the text written for the first employee.
                                                    DGV_Display_old.Rows(ctrRW).Cells(4).Value = CDec(DGV_Display_old.Rows(ctrRW).Cells(4).Value) + CDec(PAYAMOUNT.Replace("-", ""))
                                                End If
                                            Else
                                                If PAYAMOUNT.Contains("=") Then
                                                    Dim x As String() = PAYAMOUNT.Split("=")
                                                    DGV_Display_old.Rows(ctrRW).Cells(5).Value = CDec(DGV_Display_old.Rows(ctrRW).Cells(5).Value) + CDec(x(1).Replace(" ₹ ", ""))
                                                Else
                                                    ' A CDec that cannot parse its text throws to the
                                                    ' empty Catch at the end of the payroll block, so
                                                    ' the remaining employees and the Salary Payable row
                                                    ' of this voucher are skipped.
                                                    DGV_Display_old.Rows(ctrRW).Cells(5).Value = CDec(DGV_Display_old.Rows(ctrRW).Cells(5).Value) + CDec(PAYAMOUNT)
                                                End If
                                            End If
                                        Else
                                            Try
                                                DGV_Display_old.Refresh()
                                                DGV_Display_old.ColumnCount = 20
                                            Catch ex As Exception
                                            End Try
                                            ' A pay head not yet seen in this voucher gets a new
                                            ' row of its own.
                                            DGV_Display_old.Rows.Add()
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VCHDate1
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(2).Value = VCHType
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(3).Value = VCHNo
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = PAYHEADNAME
                                            If PAYAMOUNT.Contains("-") Then
                                                If PAYAMOUNT.Contains("=") Then
                                                    Dim x As String() = PAYAMOUNT.Split("=")
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                                Else
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = PAYAMOUNT.Replace("-", "")
                                                End If
                                            Else
                                                If PAYAMOUNT.Contains("=") Then
                                                    Dim x As String() = PAYAMOUNT.Split("=")
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                                Else
                                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = PAYAMOUNT
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                CtrCATLST = CtrCATLST + 1
                            Next
                            ' When no row of this voucher already names "Salary Payable"
                            ' (case-insensitive), a balancing row is added. It holds the
                            ' voucher's column 4 total minus its column 5 total.
                            Dim CreatedNewRow As Boolean = False
                            ' CreatedNewRow ends True when such a row is found, and then no
                            ' balancing row is added.
                            For j2 As Integer = i1 To DGV_Display_old.RowCount - 1
                                ' LCase on both sides also matches "SALARY PAYABLE" or "salary
                                ' payable".
                                If LCase(DGV_Display_old.Rows(j2).Cells(1).Value) = LCase("Salary Payable") Then
                                    CreatedNewRow = True
                                    Exit For
                                End If
                            Next
                            If CreatedNewRow = False Then
                                Try
                                    DGV_Display_old.Refresh()
                                    DGV_Display_old.ColumnCount = 20
                                Catch ex As Exception
                                End Try
                                DGV_Display_old.Rows.Add()
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VCHDate1
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(2).Value = VCHType
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(3).Value = VCHNo
                                ' Assigning Nothing to a Decimal gives 0, so both totals start at
                                ' 0.
                                Dim actual_total_amt_DR As Decimal = Nothing
                                Dim actual_total_amt_CR As Decimal = Nothing
                                ' The row just added lies inside this range, but its amount
                                ' cells are empty and CDec reads them as 0. Example: column 4
                                ' rows of 5000 and column 5 rows of 1200 give a Salary Payable
                                ' of 3800.
                                For j3 As Integer = i1 To DGV_Display_old.RowCount - 1
                                    actual_total_amt_DR = actual_total_amt_DR + CDec(DGV_Display_old.Rows(j3).Cells(4).Value)
                                    actual_total_amt_CR = actual_total_amt_CR + CDec(DGV_Display_old.Rows(j3).Cells(5).Value)
                                Next
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = "Salary Payable"
                                ' A negative difference is stored in column 4 as a positive
                                ' amount.
                                If actual_total_amt_DR - actual_total_amt_CR < 0 Then
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = actual_total_amt_CR - actual_total_amt_DR
                                Else
                                    ' A zero difference also lands here, writing 0 to column 5
                                    ' just before the removal below.
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = actual_total_amt_DR - actual_total_amt_CR
                                End If
                                ' A balanced voucher gets no Salary Payable row.
                                If actual_total_amt_DR - actual_total_amt_CR = 0 Then
                                    ' Example: totals of 5000 on each side give 0, so the row just
                                    ' added is removed again.
                                    DGV_Display_old.Rows.RemoveAt(DGV_Display_old.RowCount - 1)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        Try
                            DGV_Display_old.Refresh()
                            DGV_Display_old.ColumnCount = 20
                        Catch ex As Exception
                        End Try
                        ' The voucher's first row carries party name and narration. Later rows
                        ' of the same voucher repeat the party name but leave narration empty.
                        DGV_Display_old.Rows.Add()
                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VCHDate1
                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(2).Value = VCHType
                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(3).Value = VCHNo
                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(6).Value = VCHPartyName
                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(7).Value = VCHNarration

                        Dim SourceNode As XmlNodeList = VOUC.SelectNodes("LEDGERENTRIES.LIST")
                        ' CtrCATLST is not reset between LEDGERENTRIES.LIST,
                        ' ALLLEDGERENTRIES.LIST and the inventory accounting allocations. Only
                        ' the very first entry of the whole voucher fills the row added above.
                        ' Every later entry, in any of the three lists, adds a row of its own.
                        ' A voucher with none of these entries keeps a row with an empty
                        ' column 1.
                        Dim CtrCATLST = 0
                        For Each SrcNode As XmlNode In SourceNode
                            If CtrCATLST = 0 Then

                                ' Both start as "", so a failed LEDGERNAME read leaves the ledger
                                ' blank and sends the empty amount to column 5.
                                Dim LEDGERNAME = ""
                                Dim Amount1 = ""
                                Try
                                    LEDGERNAME = SrcNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = SrcNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = LEDGERNAME
                                If Amount1.Contains("-") Then
                                    If Amount1.Contains("=") Then
                                        Dim x As String() = Amount1.Split("=")
                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                    Else
                                        ' Example: "-2500.00" has no "=", so only the minus is
                                        ' removed and "2500.00" goes to column 4.
                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")

                                    End If
                                Else
                                    If Amount1.Contains("=") Then
                                        Dim x As String() = Amount1.Split("=")
                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                    Else
                                        ' Example: "2500.00" has neither "-" nor "=" and goes to
                                        ' column 5 as it stands.
                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = Amount1
                                    End If
                                End If


                            Else
                                Try
                                    DGV_Display_old.Refresh()
                                    DGV_Display_old.ColumnCount = 20
                                Catch ex As Exception
                                End Try
                                DGV_Display_old.Rows.Add()
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VCHDate1
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(2).Value = VCHType
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(3).Value = VCHNo
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(6).Value = VCHPartyName
                                ' Declared inside the branch, so each entry starts with an empty
                                ' name and amount and nothing carries over from the previous
                                ' entry.
                                Dim LEDGERNAME = ""
                                Dim Amount1 = ""
                                Try
                                    LEDGERNAME = SrcNode.SelectSingleNode("LEDGERNAME").InnerText
                                    Amount1 = SrcNode.SelectSingleNode("AMOUNT").InnerText
                                Catch ex As Exception
                                End Try
                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = LEDGERNAME
                                If Amount1.Contains("-") Then
                                    If Amount1.Contains("=") Then
                                        Dim x As String() = Amount1.Split("=")
                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                    Else
                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                    End If
                                Else
                                    If Amount1.Contains("=") Then
                                        Dim x As String() = Amount1.Split("=")
                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                    Else
                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = Amount1
                                    End If
                                End If

                            End If
                            CtrCATLST = CtrCATLST + 1
                        Next

                        ' Cost-centre allocations are expanded only for ALLLEDGERENTRIES.LIST
                        ' entries.
                        Try
                            ' Entries here are not compared with those already added from
                            ' LEDGERENTRIES.LIST, so a ledger present in both lists gets a row
                            ' from each.
                            Dim SourceNode2 As XmlNodeList = VOUC.SelectNodes("ALLLEDGERENTRIES.LIST")
                            For Each SrcNode As XmlNode In SourceNode2
                                ' Still counting from the LEDGERENTRIES.LIST loop, so this
                                ' branch runs only when that list was empty.
                                If CtrCATLST = 0 Then
                                    Dim LEDGERNAME = ""
                                    Dim Amount1 = ""
                                    Try
                                        LEDGERNAME = SrcNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = SrcNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = LEDGERNAME
                                    If Amount1.Contains("-") Then
                                        If Amount1.Contains("=") Then
                                            Dim x As String() = Amount1.Split("=")
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Amount1.Contains("=") Then
                                            Dim x As String() = Amount1.Split("=")
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = Amount1
                                        End If
                                    End If
                                    ' Row-Wise keeps all of a ledger's cost-centre allocations
                                    ' on the ledger's own row, four columns per allocation.
                                    If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then
                                        Dim SourceNodeSub As XmlNodeList = SrcNode.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim Ctr = 0
                                        ' All three reads come before any write, so an allocation
                                        ' lacking CATEGORY, a cost-centre NAME or AMOUNT writes
                                        ' nothing, yet its four-column slot is still passed over.
                                        For Each SrcNodeSub As XmlNode In SourceNodeSub
                                            Try
                                                Category = SrcNodeSub.SelectSingleNode("CATEGORY").InnerText
                                                ' Only the first COSTCENTREALLOCATIONS.LIST under
                                                ' each category is read.
                                                CostCenter = SrcNodeSub.SelectSingleNode("COSTCENTREALLOCATIONS.LIST/NAME").InnerText
                                                Amount = SrcNodeSub.SelectSingleNode("COSTCENTREALLOCATIONS.LIST/AMOUNT").InnerText
                                                ' Allocation n (from 0) uses columns 8+4n for
                                                ' category, 9+4n for cost centre, 10+4n for the
                                                ' minus-signed amount and 11+4n for the unsigned
                                                ' amount. Example: the second allocation fills
                                                ' columns 12-15.
                                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(8 + Ctr).Value = Category
                                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(9 + Ctr).Value = CostCenter

                                                ' Example: a first allocation of "-300" puts 300 in
                                                ' column 10, and a second of "450" puts 450 in
                                                ' column 15.
                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then
                                                        Dim x As String() = Amount.Split("=")
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(10 + Ctr).Value = x(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(10 + Ctr).Value = Amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If Amount.Contains("=") Then
                                                        Dim x As String() = Amount.Split("=")
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(11 + Ctr).Value = x(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(11 + Ctr).Value = Amount
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' With 20 columns, three allocations fill up to
                                            ' column 19. A fourth would index column 20 and
                                            ' throw inside the Try above, so it does not appear.
                                            ' Ctr still advances.
                                            Ctr = Ctr + 4
                                        Next
                                    ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                                        Dim SourceNodeSub As XmlNodeList = SrcNode.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim Ctr = 0

                                        ' In Column-Wise, Ctr only tells the first allocation from
                                        ' the rest; it is not a column offset.
                                        For Each SrcNodeSub As XmlNode In SourceNodeSub
                                            Try
                                                Category = SrcNodeSub.SelectSingleNode("CATEGORY").InnerText
                                                CostCenter = SrcNodeSub.SelectSingleNode("COSTCENTREALLOCATIONS.LIST/NAME").InnerText
                                                Amount = SrcNodeSub.SelectSingleNode("COSTCENTREALLOCATIONS.LIST/AMOUNT").InnerText
                                                ' Column-Wise puts the first allocation on the
                                                ' ledger row and each further allocation on a new
                                                ' row below it.
                                                If Ctr = 0 Then
                                                Else
                                                    ' These extra rows get only columns 8-11. Date,
                                                    ' ledger, type and number stay empty here.
                                                    DGV_Display_old.Rows.Add()
                                                End If
                                                ' Cells 8 to 11 of the last row take the allocation;
                                                ' when Ctr is 0 that is the ledger row itself.
                                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(8).Value = Category
                                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(9).Value = CostCenter

                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then
                                                        Dim x As String() = Amount.Split("=")
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(10).Value = x(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If Amount.Contains("=") Then
                                                        Dim x As String() = Amount.Split("=")
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(11).Value = x(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(11).Value = Amount
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' Ctr advances even after a failed read. Example: if
                                            ' the first allocation fails, Ctr is 1 for the second,
                                            ' which goes on a new row, and the ledger row keeps no
                                            ' allocation.
                                            Ctr = Ctr + 1
                                        Next
                                    End If
                                    ' Main LEDGER entries 
                                Else
                                    Try
                                        DGV_Display_old.Refresh()
                                        DGV_Display_old.ColumnCount = 20
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display_old.Rows.Add()
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VCHDate1
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(2).Value = VCHType
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(3).Value = VCHNo
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(6).Value = VCHPartyName
                                    Dim LEDGERNAME = ""
                                    Dim Amount1 = ""
                                    Try
                                        LEDGERNAME = SrcNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = SrcNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = LEDGERNAME
                                    If Amount1.Contains("-") Then
                                        If Amount1.Contains("=") Then
                                            Dim x As String() = Amount1.Split("=")
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Amount1.Contains("=") Then
                                            Dim x As String() = Amount1.Split("=")
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = Amount1
                                        End If
                                    End If
                                    ' The Row-Wise and Column-Wise handling here matches the
                                    ' first-entry branch above, applied to this entry's own new
                                    ' row.
                                    If GlobalVariable1.DB_DisplayResults = "Row-Wise" Then
                                        Dim SourceNodeSub As XmlNodeList = SrcNode.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim Ctr = 0
                                        For Each SrcNodeSub As XmlNode In SourceNodeSub
                                            Try
                                                Category = SrcNodeSub.SelectSingleNode("CATEGORY").InnerText
                                                CostCenter = SrcNodeSub.SelectSingleNode("COSTCENTREALLOCATIONS.LIST/NAME").InnerText
                                                Amount = SrcNodeSub.SelectSingleNode("COSTCENTREALLOCATIONS.LIST/AMOUNT").InnerText
                                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(8 + Ctr).Value = Category
                                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(9 + Ctr).Value = CostCenter

                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then
                                                        Dim x As String() = Amount.Split("=")
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(10 + Ctr).Value = x(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(10 + Ctr).Value = Amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If Amount.Contains("=") Then
                                                        Dim x As String() = Amount.Split("=")
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(11 + Ctr).Value = x(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(11 + Ctr).Value = Amount
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            Ctr = Ctr + 4
                                        Next
                                    ElseIf GlobalVariable1.DB_DisplayResults = "Column-Wise" Then
                                        Dim SourceNodeSub As XmlNodeList = SrcNode.SelectNodes("CATEGORYALLOCATIONS.LIST")
                                        Dim Ctr = 0
                                        For Each SrcNodeSub As XmlNode In SourceNodeSub
                                            Try
                                                Category = SrcNodeSub.SelectSingleNode("CATEGORY").InnerText
                                                CostCenter = SrcNodeSub.SelectSingleNode("COSTCENTREALLOCATIONS.LIST/NAME").InnerText
                                                Amount = SrcNodeSub.SelectSingleNode("COSTCENTREALLOCATIONS.LIST/AMOUNT").InnerText
                                                ' Same rule as above: the first allocation stays on
                                                ' this entry's row and each later one adds a row.
                                                If Ctr = 0 Then
                                                Else
                                                    DGV_Display_old.Rows.Add()
                                                End If
                                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(8).Value = Category
                                                DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(9).Value = CostCenter

                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then
                                                        Dim x As String() = Amount.Split("=")
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(10).Value = x(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(10).Value = Amount.Replace("-", "")
                                                    End If
                                                Else
                                                    If Amount.Contains("=") Then
                                                        Dim x As String() = Amount.Split("=")
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(11).Value = x(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(11).Value = Amount
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            Ctr = Ctr + 1
                                        Next
                                    End If
                                End If
                                CtrCATLST = CtrCATLST + 1
                            Next
                        Catch ex As Exception
                        End Try
                        Try
                            ' The path reaches the accounting allocations of every inventory
                            ' entry; rows from here get no cost-centre columns.
                            Dim SourceNode1 As XmlNodeList = VOUC.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                            For Each SrcNode As XmlNode In SourceNode1
                                ' Still counting across both earlier loops, so this branch
                                ' runs only when neither ledger list had an entry.
                                If CtrCATLST = 0 Then
                                    Dim LEDGERNAME = ""
                                    Dim Amount1 = ""
                                    Try
                                        LEDGERNAME = SrcNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = SrcNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = LEDGERNAME
                                    If Amount1.Contains("-") Then
                                        If Amount1.Contains("=") Then
                                            Dim x As String() = Amount1.Split("=")
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Amount1.Contains("=") Then
                                            Dim x As String() = Amount1.Split("=")
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = Amount1
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_Display_old.Refresh()
                                        DGV_Display_old.ColumnCount = 20
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display_old.Rows.Add()
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(0).Value = VCHDate1
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(2).Value = VCHType
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(3).Value = VCHNo
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(6).Value = VCHPartyName
                                    Dim LEDGERNAME = ""
                                    Dim Amount1 = ""
                                    Try
                                        LEDGERNAME = SrcNode.SelectSingleNode("LEDGERNAME").InnerText
                                        Amount1 = SrcNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(1).Value = LEDGERNAME
                                    If Amount1.Contains("-") Then
                                        If Amount1.Contains("=") Then
                                            Dim x As String() = Amount1.Split("=")
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = x(1).Replace("-₹ ", "")
                                        Else
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")
                                        End If
                                    Else
                                        If Amount1.Contains("=") Then
                                            Dim x As String() = Amount1.Split("=")
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = x(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_Display_old.Rows(DGV_Display_old.RowCount - 1).Cells(5).Value = Amount1
                                        End If
                                    End If
                                End If
                                CtrCATLST = CtrCATLST + 1
                            Next
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Catch ex As Exception
                ' Rows already added to the grid stay there when this error ends the run.
                EndProgressBar()
                MessageBox.Show("Error while reading vouchers: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Amount columns are reduced to digits and "." so Excel can read them as numbers.
            ' Example: "1,200.50 Dr" becomes "1200.50". Empty cells are left alone.
            Try
                ' Only columns 4 and 5 are cleaned; allocation amounts in columns 10, 11 and the
                ' Row-Wise columns after them keep their text.
                For CtrGridCell1 As Integer = 0 To DGV_Display_old.Rows.Count - 1
                    ' A cell never written, such as column 4 of a row with a positive amount, is
                    ' Nothing and is skipped.
                    If DGV_Display_old.Rows(CtrGridCell1).Cells(4).Value Is Nothing Then
                    Else
                        ' Decimal values written by the payroll merge become text at this point.
                        DGV_Display_old.Rows(CtrGridCell1).Cells(4).Value = DGV_Display_old.Rows(CtrGridCell1).Cells(4).Value.ToString().Replace("-", "")
                        Dim cellvalue As String = DGV_Display_old.Rows(CtrGridCell1).Cells(4).Value
                        ' A cell whose text is "" passes this check untouched and is written back
                        ' unchanged.
                        If Not cellvalue = Nothing Then
                            ' The loop walks the original string, because Replace returns a
                            ' new string and leaves the one being enumerated unchanged.
                            For Each c1 In cellvalue
                                Select Case c1
                                    Case "1"c
                                    Case "2"c
                                    Case "3"c
                                    Case "4"c
                                    Case "5"c
                                    Case "6"c
                                    Case "7"c
                                    Case "8"c
                                    Case "9"c
                                    Case "0"c
                                    Case "."c
                                    Case Else
                                        ' Replace removes every copy of the character at once, so
                                        ' later copies in the loop have nothing left to remove.
                                        ' Example: " 800" loses its space and becomes "800".
                                        cellvalue = cellvalue.Replace(c1, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display_old.Rows(CtrGridCell1).Cells(4).Value = cellvalue
                    End If
                    ' Column 5 skips the separate minus removal, since the character filter drops
                    ' "-" anyway.
                    If DGV_Display_old.Rows(CtrGridCell1).Cells(5).Value Is Nothing Then
                    Else
                        Dim cellvalue1 As String = DGV_Display_old.Rows(CtrGridCell1).Cells(5).Value
                        If Not cellvalue1 = Nothing Then
                            For Each c1 In cellvalue1
                                Select Case c1
                                    Case "1"c
                                    Case "2"c
                                    Case "3"c
                                    Case "4"c
                                    Case "5"c
                                    Case "6"c
                                    Case "7"c
                                    Case "8"c
                                    Case "9"c
                                    Case "0"c
                                    Case "."c
                                    Case Else
                                        cellvalue1 = cellvalue1.Replace(c1, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display_old.Rows(CtrGridCell1).Cells(5).Value = cellvalue1
                    End If
                Next
            Catch ex As Exception
            End Try
            ' These alignments affect only the grid's own display, not the sheet.
            DGV_Display_old.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display_old.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Try
                ' Columns are removed from the highest index down, so each index still points
                ' at the column it named. Because all removals share one Try, the first
                ' out-of-range index stops every removal after it.
                DGV_Display_old.Columns.RemoveAt(27)
                DGV_Display_old.Columns.RemoveAt(26)
                DGV_Display_old.Columns.RemoveAt(25)
                DGV_Display_old.Columns.RemoveAt(24)
                DGV_Display_old.Columns.RemoveAt(23)
                DGV_Display_old.Columns.RemoveAt(22)
                DGV_Display_old.Columns.RemoveAt(21)
                DGV_Display_old.Columns.RemoveAt(20)
                DGV_Display_old.Columns.RemoveAt(19)
                DGV_Display_old.Columns.RemoveAt(18)
                DGV_Display_old.Columns.RemoveAt(17)
                DGV_Display_old.Columns.RemoveAt(16)
                DGV_Display_old.Columns.RemoveAt(15)
                DGV_Display_old.Columns.RemoveAt(14)
                DGV_Display_old.Columns.RemoveAt(13)
                DGV_Display_old.Columns.RemoveAt(12)
                DGV_Display_old.Columns.RemoveAt(11)
                DGV_Display_old.Columns.RemoveAt(10)
                DGV_Display_old.Columns.RemoveAt(9)
                DGV_Display_old.Columns.RemoveAt(8)
            Catch ex As Exception
            End Try
            ' GFName is set before the row check, so it reads "DayBook" even when no sheet is
            ' created.
            GFName = "DayBook"
            ' With no rows, the message is shown and no worksheet is created.
            If DGV_Display_old.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Adding after the active sheet makes the new sheet active. Every later
            ' ActiveSheet reference means this new sheet.
            Dim WorksheetName As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            ' A selection not listed here leaves GFName as "DayBook".
            If Validate_VchType = "All VchType" Then
                GFName = "DB_All"
            ElseIf Validate_VchType = "Sales Vouchers" Then
                GFName = "DB_Sales"
            ElseIf Validate_VchType = "Purchase Vouchers" Then
                GFName = "DB_Purchase"
            ElseIf Validate_VchType = "Journal Vouchers" Then
                GFName = "DB_Journal"
            ElseIf Validate_VchType = "Payment Vouchers" Then
                GFName = "DB_Payment"
            ElseIf Validate_VchType = "Receipt Vouchers" Then
                GFName = "DB_Receipt"
            ElseIf Validate_VchType = "Contra Vouchers" Then
                GFName = "DB_Contra"
            ElseIf Validate_VchType = "CreditNote" Then
                GFName = "DB_CrNote"
            ElseIf Validate_VchType = "DebitNote" Then
                GFName = "DB_DrNote"
            End If
            ' path holds the fixed base name handed to ListOfSheetNames.
            Dim path As String = "Tally_VchNo_Dup"
            Dim Nm As String = Nothing
            Try
                ' If ListOfSheetNames fails, the sheet keeps Excel's default name, and
                ' Validate_ShtName and tabname keep their earlier values.
                Nm = ListOfSheetNames(path)
                ' Excel throws when a sheet name is already in use, and the Catch then also skips
                ' setting Validate_ShtName and tabname.
                Globals.ThisAddIn.Application.ActiveSheet.Name = Nm
                Validate_ShtName = Nm
                ' The trailing "$" is the form a worksheet name takes as a table name in OLE
                ' DB queries against a workbook.
                tabname = Nm & "$"
            Catch
            End Try
            Try
                ' Errors from Delimiters are ignored and the sheet build goes on.
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 gets one header per grid column. Example: 20 grid columns fill A1 to T1.
            For pp1 As Integer = 0 To DGV_Display_old.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, pp1 + 1) = DGV_Display_old.Columns.Item(pp1).HeaderText.ToString
            Next
            Dim Numericlst As New ArrayList
            Try
                For Each DGV As DataGridViewColumn In DGV_Display_old.Columns
                    ' Columns tagged "N", "c" or "D" get right alignment and the Comma style
                    ' further down.
                    If DGV.Tag = "N" Or DGV.Tag = "c" Or DGV.Tag = "D" Then
                        Numericlst.Add(DGV.Index)
                    End If
                Next
            Catch ex As Exception
            End Try
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missing As Object = System.Reflection.Missing.Value
            Dim first As Object = xlSheet

            ' Row 1 is bolded before the paste and bolded again at the end.
            first.Range("A1", missing).EntireRow.Font.Bold = True
            DGV_Display_old.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' SelectAll makes GetClipboardContent cover every cell of the grid.
            DGV_Display_old.SelectAll()
            ' The grid is copied as tab-separated text without headers, so Excel parses the
            ' pasted numbers itself. This replaces the user's clipboard, which is cleared
            ' afterwards.
            Dim result As String = TryCast(DGV_Display_old.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(result, TextDataFormat.UnicodeText)
            ' The target starts below the header row. Example: 20 columns and 150 rows give
            ' A2:T151.
            first.Range("A2:" & ConvertToLetter(DGV_Display_old.ColumnCount) & (DGV_Display_old.RowCount + 1), missing).Select()
            ' Paste goes into the selected block starting at A2, so the headers in row 1 stay
            ' intact.
            first.Paste()
            Clipboard.Clear()
            first = Nothing
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Later steps override parts of this: columns A, D, E and F are right-aligned further
            ' down.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before turning FreezePanes on keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Each used column is selected in turn so Selection.ColumnWidth reads its width; the
            ' sheet column is i + 1.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                ' Autofit can make long narrations very wide. Widths over 80 are capped and
                ' those columns wrap instead.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    ' Example: an autofit width of 120 becomes 80 with wrapped text, while a width
                    ' of 60 is left alone.
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
            Try
                ' Right-aligns columns A, D, E and F.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch Ex As Exception
            End Try
            Try
                ' Numericlst holds grid indexes from 0, so + 1 gives the sheet column number.
                For i As Integer = 0 To Numericlst.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.columns(Numericlst.Item(i) + 1).select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    ' Comma is Excel's built-in number style with thousands separators.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Next
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch Ex As Exception
            End Try
            Try
                ' Column letters are grid index + 1. E:F are the two amount columns 4 and 5.
                ' K:L, O:P and S:T are the amount pairs of the first three Row-Wise
                ' allocations (grid columns 10-11, 14-15, 18-19).
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                ' W:X and AA:AB are grid columns 22-23 and 26-27, the amount pairs of a fourth and
                ' fifth Row-Wise allocation; with 20 grid columns they stay empty.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("W:X").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("AA:AB").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch Ex As Exception
            End Try
            Try
                ' The same allocation amount pairs are right-aligned; an error stops the rest of
                ' this block.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:L").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Columns("O:P").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Columns("S:T").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Columns("W:X").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Columns("AA:AB").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Filters on the region around A1, so every pasted column gets a filter
                ' button.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
            Try
                ' Runs on every pass, whether or not the fallback file was written.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML") Then
                    ' An error deleting the file is ignored and the sheet stays as built.
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                ' Row-Wise deletes every sheet row whose column B is blank, such as a voucher
                ' row that received no ledger entry. Column-Wise must not do this, because its
                ' extra allocation rows have a blank column B on purpose. SpecialCells throws
                ' when no blank cell exists, which the Catch absorbs.
                If DB_DisplayResults = "Row-Wise" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
                ElseIf DB_DisplayResults = "Column-Wise" Then
                    ' FillFromAbove runs instead of the deletion, and its errors are absorbed by
                    ' the same Catch.
                    FillFromAbove()
                End If
            Catch ex As Exception
            End Try
            Try
                ' Comma style on E:F is applied again after the rows were deleted or filled above.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                ' Column A, the date, ends right-aligned; this repeats the alignment given to it
                ' earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try
            Try
                ' Both share one Try, so an error in HormoniseColName also skips
                ' HormoniseWorksheetName.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Closing the form does not end this method. The lines after it still run.
            Me.Close()
            EndProgressBar()
            ' Repeated because the column-wide alignments above also changed the header cells of
            ' those columns.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Screen updating and alerts are restored here and in the outer Catch. The two
            ' early exits above restore only ScreenUpdating.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' An error after Worksheets.Add leaves the new sheet in the workbook, partly built.
            EndProgressBar()
            MessageBox.Show("Error while creating the sheet: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

End Class
