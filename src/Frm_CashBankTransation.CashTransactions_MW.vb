' Turns vouchers exported from Tally for each ledger ticked in Chk_Grpledger_MW2_Cash into a
' transaction sheet. For each ledger an XML collection request is sent and the cleaned response is
' parsed. Each voucher becomes one or more rows of the ten-column grid DGV_CashAndBank, then an
' ODBC ledger list fills parent and primary group and amounts are cut down to digits. The grid is
' pasted into a new sheet, a grouping query through FrmNavigate writes a de-duplicated, sorted
' copy that takes over that sheet's name, and columns the user did not ask for are deleted. The
' steps share state through GlobalVariable1 and the fields Ledger, SheetFileName and Org_ShtName.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.Odbc
Imports System.IO
Imports System.Text.RegularExpressions
Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    Private Sub CashTransactions_MW()
        ' Alerts stay off for the whole run so Excel does not stop for confirmation, for example
        ' when the first sheet is deleted after the de-duplicated export. Screen updating is off
        ' so the many Select calls below do not redraw the sheet each time.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        'Code to Check whether the at-least one ledger are selected ?
        Try
            ' In all mode every item is ticked, so the CheckedItems loop below covers the whole
            ' list. In specific mode an empty selection ends the method before the progress bar
            ' starts. When neither radio button is set, neither branch runs and the loop uses
            ' whatever is already ticked.
            If Rb_SL_All_MW2_Cash.Checked = True Then
                Dim i As Integer
                For i = 0 To Chk_Grpledger_MW2_Cash.Items.Count - 1
                    Chk_Grpledger_MW2_Cash.SetItemChecked(i, True)
                Next i
            ElseIf Rb_SL_Specific_MW2_Cash.Checked = True Then
                If Chk_Grpledger_MW2_Cash.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one ledger to perform this function", "T-CAAT",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try

        Dim xLedgers As Object
        Try
            GlobalVariable1.StartProgressBar1()
            Dim ResponseXML As String = Nothing
            ' Rows build up in DGV_CashAndBank across all selected ledgers, so the grid is emptied
            ' once here and not once per ledger. The request text is reset so no earlier request
            ' is left in GlobalVariable1.
            GlobalVariable1.RequestXML = Nothing
            DGV_CashAndBank.Rows.Clear()
            ' Ledger is a class field, so the last name processed stays in it after the method
            ' ends. The loop body runs one full request, parse and enrichment pass per ticked
            ' ledger. A voucher that posts to two ticked ledgers is fetched once for each and
            ' yields identical rows, which the grouping query near the end merges.
            For Each xLedgers In Chk_Grpledger_MW2_Cash.CheckedItems
                Ledger = xLedgers.ToString()
                ' Apostrophes and double quotes are stripped, and '&' is escaped as &amp;, only
                ' for names that contain '&'. Other names go into the request unchanged. The name
                ' sits inside the quoted CHILDOF text of the XML request, where a bare '&' would
                ' make the request malformed XML.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("'", "")
                        Ledger = Ledger.Replace(Chr(34), "")
                    Catch ex As Exception

                    End Try

                Else
                    Ledger = Ledger
                End If
                'To Make Connection with Tally

                Try
                    ' The request asks for the vouchers whose ledger entries belong to the ledger
                    ' named in CHILDOF, limited to the period from StartingYear to EndingYear, and
                    ' fetches all ledger entries, the party name and the narration.
                    ' Response_TallyRequest takes no arguments, so the request reaches it only
                    ' through GlobalVariable1.RequestXML, which must be assigned first.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "" + GlobalVariable1.StartingYear + "" + Chr(34) + "</SVFROMDATE><SVTODATE TYPE=" + Chr(34) + "Date" + Chr(34) + ">" + Chr(34) + "" + GlobalVariable1.EndingYear + "" + Chr(34) + "</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=" + Chr(34) + "Vouchers of Party" + Chr(34) + " ISMODIFY=" + Chr(34) + "No" + Chr(34) + "><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" + Chr(34) + "" + Ledger + "" + Chr(34) + "</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ResponseXML = Nothing

                    ResponseXML = GlobalVariable1.Response_TallyRequest()
                    'Code to Adjust ResponseXml
                    Try
                        ' Every question mark is removed from the response text. On a Nothing
                        ' response the Replace throws, and the empty Catch leaves ResponseXML as
                        ' Nothing for the emptiness check further down.
                        ResponseXML = ResponseXML.Replace("?", "")
                    Catch ex As Exception

                    End Try
                    'code to adjust Responsexml second time
                    Try
                        ' HttpReplace gets nothing passed and returns nothing here, so ResponseXML
                        ' itself is not changed by this call. Any exception it raises is ignored,
                        ' both here and in the second call below.
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' A failed request ends the whole method. Remaining ledgers are skipped, rows
                    ' already gathered are not written to a sheet, and the progress bar is closed
                    ' before the message appears.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message & "", "eCAAT",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                'Code to adjust ReponseXml third time
                Try

                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                GlobalVariable1.STartProgressBar()
                'Code to check whether that ledger has transactions
                If ResponseXML = Nothing Then
                    ' A VB String compared with = to Nothing is also true when it is empty, so an
                    ' empty response counts as no response. This exits the whole method, not just
                    ' this ledger: later ledgers go unrequested and no sheet is created.
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If
                'code to replace with null values
                Try

                    Dim input As String = ResponseXML
                    ' Removes encoded line breaks so multi-line narrations come out on one line.
                    ' It also drops &quot; entities, so quote marks vanish from names and
                    ' narrations instead of being decoded.
                    Dim reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output As String = reg.Replace(input, "")
                    ResponseXML = output
                Catch ex As Exception

                End Try
                'Code to replace special characters as null values
                Try
                    ' XML 1.0 does not allow the control character Chr(5) in a document, so it is
                    ' turned into a space before parsing. Without this step XmlDocument.Load would
                    ' reject the whole response.
                    ResponseXML = ResponseXML.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                'Code to Load in XmlDocument
                Try
                    Dim xmlDoc As New Xml.XmlDocument()
                    Try
                        ' Parsing the string is tried first. If that fails, GetNewXMLFile is given
                        ' the same text and the document is loaded from test_Db.XML under
                        ' pfFolderPath\PRISAREX\T_CAAT. If that load also throws, the outer Catch
                        ' takes it and this ledger contributes no vouchers.
                        xmlDoc.Load(New StringReader(ResponseXML))
                    Catch ex As Exception

                        GetNewXMLFile(ResponseXML)
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                    End Try

                    ' Each VOUCHER element directly under ENVELOPE/BODY/DATA/COLLECTION is handled
                    ' once. Because the path is absolute, voucher elements placed anywhere else in
                    ' the response are not picked up.
                    Dim nodes As Xml.XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                    For Each node As Xml.XmlNode In nodes
                        Dim dateStr As String = ""
                        Dim VouType As String = ""
                        Dim VouNum As String = ""
                        Dim PatName As String = ""
                        Dim Narration As String = Nothing
                        Dim formattedDate As String = Nothing
                        ' Every voucher starts from empty header values, so a field missing in the
                        ' XML leaves a blank cell instead of the previous voucher's value.
                        ' OptionalAttribute defaults to NO, so a voucher without ISOPTIONAL is
                        ' treated as regular.
                        Dim OptionalAttribute As String = "NO"
                        ' The four reads share one Try, so the first missing node stops the reads
                        ' after it. Without VOUCHERTYPENAME, for example, neither the number nor
                        ' the optional flag is read. An optional voucher numbered 12 becomes
                        ' (Optional)12, which keeps it apart from a regular voucher 12 in the
                        ' grouping query.
                        Try
                            dateStr = node.SelectSingleNode("DATE").InnerText
                            VouType = node.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VouNum = node.SelectSingleNode("VOUCHERNUMBER").InnerText
                            OptionalAttribute = node.SelectSingleNode("ISOPTIONAL").InnerText
                            If LCase(OptionalAttribute) = LCase("Yes") Then
                                VouNum = "(Optional)" + VouNum
                            End If
                        Catch ex As Exception

                        End Try
                        ' Party name and narration are read in Try blocks of their own, so a
                        ' voucher without them still keeps its date, type and number.
                        Try
                            PatName = node.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            Narration = node.SelectSingleNode("NARRATION").InnerText
                        Catch ex As System.Exception

                        End Try
                        Try
                            ' DATE is taken as eight characters: year, month, day. CDate only acts
                            ' as a check, since both the normal path and the Catch build the same
                            ' text: day, getMonthName of the month digits, then year, separated by
                            ' spaces. For 20230415 that is 15, getMonthName("04") and 2023. A
                            ' blank DATE leaves formattedDate as Nothing. A shorter one makes the
                            ' Substring in the Catch throw as well, which ends the voucher loop
                            ' for this ledger through the outer Catch.
                            If Not dateStr Is Nothing AndAlso Not dateStr = "" Then
                                formattedDate = CDate(dateStr.Substring(6, 2) & "/" & dateStr.Substring(4, 2) & "/" & dateStr.Substring(0, 4))

                                formattedDate = dateStr.Substring(6, 2) + " " + getMonthName(dateStr.Substring(4, 2)) + " " + dateStr.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            formattedDate = dateStr.Substring(6, 2) + " " + getMonthName(dateStr.Substring(4, 2)) + " " + dateStr.Substring(0, 4)
                        End Try

                        'code to check vouchertyape is payroll

                        If LCase(VouType) = LCase("payroll") Then
                            ' Payroll vouchers, matched on the type name payroll in any case, are
                            ' laid out per pay head instead of per ledger entry. CatEntryListCount
                            ' is the grid's row count before this voucher, so it is the index of
                            ' the voucher's first row and limits every later search to this
                            ' voucher's rows.
                            Dim CatEntryListCount As Integer = DGV_CashAndBank.RowCount
                            Try
                                Try
                                    DGV_CashAndBank.Refresh()
                                    ' ColumnCount is set to 10 before each new row so that cell
                                    ' indexes 0 to 9 exist. If setting it throws, the error is
                                    ' ignored and the row is added anyway.
                                    DGV_CashAndBank.ColumnCount = 10
                                Catch ex As Exception

                                End Try
                                DGV_CashAndBank.Rows.Add()
                                ' The first row of a voucher carries every header field, narration
                                ' included. Rows added later for the same voucher repeat date,
                                ' type and number but leave the narration empty.
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = formattedDate
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VouType
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VouNum
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PatName

                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(7).Value = Narration
                                Dim nodeList As Xml.XmlNodeList
                                ' Only the first EMPLOYEEENTRIES.LIST creates rows, one per pay
                                ' head: its first pay head fills the row just added, and each
                                ' further pay head adds a row. Later employees are merged into
                                ' those rows by pay head name, so the voucher ends with one row
                                ' per distinct pay head rather than one per employee.
                                nodeList = node.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim VoucherNodeCount As Integer = 0
                                For Each childNode As Xml.XmlNode In nodeList
                                    If VoucherNodeCount = 0 Then
                                        Dim nodeInnerList As Xml.XmlNodeList
                                        nodeInnerList = childNode.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim VoucherNodeInnerCount As Integer = 0
                                        ' v_Ledger and v_Amt are declared outside the pay head
                                        ' loop, so a pay head whose PAYHEADNAME or AMOUNT cannot
                                        ' be read keeps the values of the pay head before it.
                                        Dim v_Ledger _
                                        As String = ""

                                        Dim v_Amt As String = ""

                                        For Each cnode As Xml.XmlNode In nodeInnerList

                                            If VoucherNodeInnerCount = 0 Then

                                                Try
                                                    v_Ledger = cnode.SelectSingleNode("PAYHEADNAME").InnerText
                                                    v_Amt = cnode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger
                                                ' The sign decides the column. An amount containing
                                                ' a minus goes, without its minus, into cell 4,
                                                ' which the sheet query names Debit. Any other
                                                ' amount goes into cell 5, Credit. When the text
                                                ' contains '=', only the part after the first '=' is
                                                ' kept and a rupee sign with its minus or
                                                ' surrounding spaces is removed. What remains is
                                                ' reduced to digits later.
                                                If v_Amt.Contains("-") Then
                                                    If v_Amt.Contains("=") Then
                                                        Dim Strarr As String() = v_Amt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                                    End If
                                                Else
                                                    If v_Amt.Contains("=") Then
                                                        Dim Strarr As String() = v_Amt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                                    End If
                                                End If
                                            Else
                                                ' Every pay head after the first gets a row of its
                                                ' own with date, type, number and party but no
                                                ' narration. Its amount follows the same sign rule
                                                ' as the first pay head.
                                                Try
                                                    DGV_CashAndBank.Refresh()
                                                    DGV_CashAndBank.ColumnCount = 10
                                                Catch ex As Exception

                                                End Try
                                                DGV_CashAndBank.Rows.Add()
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = formattedDate
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VouType
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VouNum
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PatName

                                                Try
                                                    v_Ledger = cnode.SelectSingleNode("PAYHEADNAME").InnerText
                                                    v_Amt = cnode.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception

                                                End Try
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger
                                                If v_Amt.Contains("-") Then
                                                    If v_Amt.Contains("=") Then
                                                        Dim Strarr As String() = v_Amt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                                    End If
                                                Else
                                                    If v_Amt.Contains("=") Then
                                                        Dim Strarr As String() = v_Amt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                                    End If
                                                End If
                                            End If
                                            VoucherNodeInnerCount = VoucherNodeInnerCount + 1
                                        Next
                                    Else
                                        Dim nodeInnerList As Xml.XmlNodeList
                                        nodeInnerList = childNode.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim VoucherNodeInnerCount As Integer = 0
                                        Dim v_Ledger _
                                        As String = ""

                                        Dim v_Amt As String = ""

                                        For Each cnode As Xml.XmlNode In nodeInnerList
                                            Try
                                                v_Ledger = cnode.SelectSingleNode("PAYHEADNAME").InnerText
                                                v_Amt = cnode.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception

                                            End Try
                                            ' For a later employee the pay head is looked up only
                                            ' among this voucher's rows, from CatEntryListCount to
                                            ' the last row, and the first row whose particulars
                                            ' equal the name wins. Example: a first employee with
                                            ' Basic credit 20000 and a second with Basic credit
                                            ' 15000 leave one Basic row with credit 35000.
                                            Dim Check_row_ndexExists As Boolean = False
                                            Dim Get_row_ndex As Integer = 0
                                            For LoopC As Integer = CatEntryListCount To DGV_CashAndBank.RowCount - 1

                                                If DGV_CashAndBank.Rows(LoopC).Cells(1).Value = v_Ledger Then
                                                    Check_row_ndexExists = True
                                                    Get_row_ndex = LoopC
                                                    Exit For
                                                Else
                                                    Check_row_ndexExists = False
                                                End If

                                            Next
                                            ' A matched amount is added to the column its own sign
                                            ' picks, so one row can end up with both a debit and a
                                            ' credit. For example, Basic credit 20000 followed by
                                            ' Basic -500 leaves credit 20000 and debit 500 on the
                                            ' same row.
                                            If Check_row_ndexExists = True Then
                                                If v_Amt.Contains("-") Then
                                                    If v_Amt.Contains("=") Then
                                                        Dim Strarr As String() = v_Amt.Split("=")
                                                        ' Both the running total and the new amount go
                                                        ' through CDec, so fractions are kept. An empty cell
                                                        ' counts as 0. Text that is not a
                                                        ' number throws; the Catch at 167 takes it and the
                                                        ' rest of this voucher is skipped.
                                                        DGV_CashAndBank.Rows(Get_row_ndex).Cells(4).Value = CDec(DGV_CashAndBank.Rows(Get_row_ndex).Cells(4).Value) + CDec(Strarr(1).Replace("-₹ ", ""))
                                                    Else
                                                        ' Without '=', only the minus is stripped before
                                                        ' adding. A running debit of 500 plus an amount of
                                                        ' -250 gives 750.
                                                        DGV_CashAndBank.Rows(Get_row_ndex).Cells(4).Value = CDec(DGV_CashAndBank.Rows(Get_row_ndex).Cells(4).Value) + CDec(v_Amt.Replace("-", ""))
                                                    End If
                                                Else
                                                    If v_Amt.Contains("=") Then
                                                        Dim Strarr As String() = v_Amt.Split("=")
                                                        DGV_CashAndBank.Rows(Get_row_ndex).Cells(5).Value = CDec(DGV_CashAndBank.Rows(Get_row_ndex).Cells(5).Value) + CDec(Strarr(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_CashAndBank.Rows(Get_row_ndex).Cells(5).Value = CDec(DGV_CashAndBank.Rows(Get_row_ndex).Cells(5).Value) + CDec(v_Amt)
                                                    End If
                                                End If
                                            Else
                                                ' A pay head the first employee did not have gets a
                                                ' new row holding date, type, number and particulars
                                                ' only. Party name and narration stay empty on it.
                                                Try
                                                    DGV_CashAndBank.Refresh()
                                                    DGV_CashAndBank.ColumnCount = 10
                                                Catch ex As Exception

                                                End Try
                                                DGV_CashAndBank.Rows.Add()
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = formattedDate
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VouType
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VouNum

                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger
                                                If v_Amt.Contains("-") Then
                                                    If v_Amt.Contains("=") Then
                                                        Dim Strarr As String() = v_Amt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                                    End If
                                                Else
                                                    If v_Amt.Contains("=") Then
                                                        Dim Strarr As String() = v_Amt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                                    End If
                                                End If
                                            End If

                                        Next
                                    End If
                                    VoucherNodeCount = VoucherNodeCount + 1
                                Next

                                'code to check whether the  parent has salary payable
                                Dim Check_SalaryPayableExists As Boolean = False

                                ' The balancing row is added only when none of this voucher's rows
                                ' already names Salary Payable, compared without regard to case.
                                For LoopC As Integer = CatEntryListCount To DGV_CashAndBank.RowCount - 1
                                    If LCase(DGV_CashAndBank.Rows(LoopC).Cells(1).Value) = LCase("Salary Payable") Then
                                        Check_SalaryPayableExists = True
                                        Exit For
                                    End If
                                Next
                                'code to add ann entry with salary payable
                                If Check_SalaryPayableExists = False Then
                                    Try
                                        DGV_CashAndBank.Refresh()
                                        DGV_CashAndBank.ColumnCount = 10
                                    Catch ex As Exception

                                    End Try
                                    ' This is the balancing row: total debit minus total credit of
                                    ' this voucher's rows, written as credit. With debits 50000
                                    ' and credits 45000 it adds Salary Payable with credit 5000.
                                    ' The sum also covers the new row, whose empty cells convert
                                    ' to 0. A zero difference removes the row again. A negative
                                    ' one is written as a positive debit instead.
                                    DGV_CashAndBank.Rows.Add()
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = formattedDate
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VouType
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VouNum
                                    Dim Debit_Salary As Decimal = 0
                                    Dim Credit_Salary As Decimal = 0
                                    For LoopC As Integer = CatEntryListCount To DGV_CashAndBank.RowCount - 1

                                        ' CDec turns an empty cell into 0, but text it cannot read
                                        ' makes it throw. The Catch around the payroll branch
                                        ' swallows that, and the row just added stays in the grid
                                        ' with date, type and number but no particulars.
                                        Debit_Salary += CDec(DGV_CashAndBank.Rows(LoopC).Cells(4).Value)
                                        Credit_Salary += CDec(DGV_CashAndBank.Rows(LoopC).Cells(5).Value)
                                    Next
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    If Debit_Salary - Credit_Salary < 0 Then
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Credit_Salary - Debit_Salary
                                    Else
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Debit_Salary - Credit_Salary
                                    End If
                                    If (Debit_Salary - Credit_Salary) = 0 Then
                                        DGV_CashAndBank.Rows.RemoveAt(DGV_CashAndBank.RowCount - 1)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                        Else

                            'code to add the values other than payroll
                            Try
                                DGV_CashAndBank.Refresh()
                                DGV_CashAndBank.ColumnCount = 10
                            Catch ex As Exception

                            End Try
                            ' Non-payroll vouchers get one row per ledger entry. The first entry
                            ' found fills the row added here, which is the only row of the voucher
                            ' that carries the narration.
                            DGV_CashAndBank.Rows.Add()
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = formattedDate
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VouType
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VouNum
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PatName

                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(7).Value = Narration

                            Dim nodeList As Xml.XmlNodeList
                            nodeList = node.SelectNodes("LEDGERENTRIES.LIST")
                            ' VoucherNodeCount is not reset between LEDGERENTRIES.LIST,
                            ' ALLLEDGERENTRIES.LIST and the inventory allocations. Only the very
                            ' first entry across all three lists shares the header row, and every
                            ' other entry adds a row of its own. A voucher with no entries in any
                            ' list keeps one row with empty particulars and no amount.
                            Dim VoucherNodeCount As Integer = 0
                            For Each childNode As Xml.XmlNode In nodeList
                                If VoucherNodeCount = 0 Then
                                    Dim v_Ledger _
                                    As String = ""

                                    Dim v_Amt As String = ""
                                    Try
                                        ' LEDGERNAME and AMOUNT are read in one Try. If AMOUNT is
                                        ' missing, the ledger name is still written and v_Amt
                                        ' stays an empty string with neither '-' nor '=', so the
                                        ' credit cell receives that empty string.
                                        v_Ledger = childNode.SelectSingleNode("LEDGERNAME").InnerText
                                        v_Amt = childNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger

                                    If v_Amt.Contains("-") Then
                                        If v_Amt.Contains("=") Then
                                            Dim Strarr As String() = v_Amt.Split("=")
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If v_Amt.Contains("=") Then
                                            Dim Strarr As String() = v_Amt.Split("=")
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashAndBank.Refresh()
                                        DGV_CashAndBank.ColumnCount = 10
                                    Catch ex As Exception

                                    End Try
                                    ' Each later entry repeats date, type, number and party name
                                    ' on its own row. Narration is left empty.
                                    DGV_CashAndBank.Rows.Add()
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = formattedDate
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VouType
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VouNum
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PatName
                                    Dim v_Ledger As String = ""
                                    Dim v_Amt As String = ""
                                    Try
                                        v_Ledger = childNode.SelectSingleNode("LEDGERNAME").InnerText
                                        v_Amt = childNode.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger
                                    If v_Amt.Contains("-") Then
                                        If v_Amt.Contains("=") Then
                                            Dim Strarr As String() = v_Amt.Split("=")
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                        End If
                                    Else
                                        If v_Amt.Contains("=") Then
                                            Dim Strarr As String() = v_Amt.Split("=")
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                        End If
                                    End If
                                End If

                                VoucherNodeCount = VoucherNodeCount + 1
                            Next
                            'Code to extract data from "All Ledger Entries List"
                            Try
                                Dim nodeListUnder_ALLLEDGERENTRIES As Xml.XmlNodeList

                                ' ALLLEDGERENTRIES.LIST is the list the request fetches by name.
                                ' Its entries are handled exactly like those of LEDGERENTRIES.LIST
                                ' and appended after them.
                                nodeListUnder_ALLLEDGERENTRIES = node.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each childNode As Xml.XmlNode In nodeListUnder_ALLLEDGERENTRIES
                                    If VoucherNodeCount = 0 Then


                                        Dim v_Ledger _
                                        As String = ""

                                        Dim v_Amt As String = ""
                                        Try
                                            v_Ledger = childNode.SelectSingleNode("LEDGERNAME").InnerText
                                            v_Amt = childNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger

                                        If v_Amt.Contains("-") Then
                                            If v_Amt.Contains("=") Then
                                                Dim Strarr As String() = v_Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                            End If
                                        Else
                                            If v_Amt.Contains("=") Then
                                                Dim Strarr As String() = v_Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_CashAndBank.Refresh()
                                            DGV_CashAndBank.ColumnCount = 10
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashAndBank.Rows.Add()
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = formattedDate
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VouType
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VouNum
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PatName
                                        Dim v_Ledger As String = ""
                                        Dim v_Amt As String = ""
                                        Try
                                            v_Ledger = childNode.SelectSingleNode("LEDGERNAME").InnerText
                                            v_Amt = childNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger
                                        If v_Amt.Contains("-") Then
                                            If v_Amt.Contains("=") Then
                                                Dim Strarr As String() = v_Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                            End If
                                        Else
                                            If v_Amt.Contains("=") Then
                                                Dim Strarr As String() = v_Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                            End If
                                        End If

                                    End If


                                    VoucherNodeCount = VoucherNodeCount + 1
                                Next
                            Catch ex As Exception

                            End Try
                            'Code to extract data from "Inventory list"
                            Try
                                Dim nodeListUnder_ALLINVENTORy As Xml.XmlNodeList

                                ' Ledger allocations are taken only where
                                ' ACCOUNTINGALLOCATIONS.LIST sits directly under
                                ' ALLINVENTORYENTRIES.LIST. They are added last, one row each, by
                                ' the same rules as the ledger lists.
                                nodeListUnder_ALLINVENTORy = node.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each childNode As Xml.XmlNode In nodeListUnder_ALLINVENTORy
                                    If VoucherNodeCount = 0 Then


                                        Dim v_Ledger _
                                        As String = ""

                                        Dim v_Amt As String = ""
                                        Try
                                            v_Ledger = childNode.SelectSingleNode("LEDGERNAME").InnerText
                                            v_Amt = childNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger

                                        If v_Amt.Contains("-") Then
                                            If v_Amt.Contains("=") Then
                                                Dim Strarr As String() = v_Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                            End If
                                        Else
                                            If v_Amt.Contains("=") Then
                                                Dim Strarr As String() = v_Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_CashAndBank.Refresh()
                                            DGV_CashAndBank.ColumnCount = 10
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashAndBank.Rows.Add()
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = formattedDate
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VouType
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VouNum
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PatName
                                        Dim v_Ledger As String = ""
                                        Dim v_Amt As String = ""
                                        Try
                                            v_Ledger = childNode.SelectSingleNode("LEDGERNAME").InnerText
                                            v_Amt = childNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = v_Ledger
                                        If v_Amt.Contains("-") Then
                                            If v_Amt.Contains("=") Then
                                                Dim Strarr As String() = v_Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Strarr(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = v_Amt.Replace("-", "")
                                            End If
                                        Else
                                            If v_Amt.Contains("=") Then
                                                Dim Strarr As String() = v_Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Strarr(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = v_Amt
                                            End If
                                        End If

                                    End If


                                    VoucherNodeCount = VoucherNodeCount + 1
                                Next
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                Catch ex As System.Exception

                End Try

                Try
                    Dim OrdBook As New OdbcConnection
                    Dim dtbl As New System.Data.DataTable
                    Try
                        ' The DSN is chosen by the bitness of the running process: a four-byte
                        ' IntPtr means 32-bit and eight bytes means 64-bit, and both point at port
                        ' 9000 on the local machine. If neither matches, the connection has no
                        ' connection string, Open throws, and the parent and group columns stay
                        ' empty for this pass.
                        If IntPtr.Size = 4 Then 'equivalent to 32 bit
                            OrdBook = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then 'equivalent to 64 bit
                            OrdBook = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As System.Exception

                    End Try

                    Dim Str As String = ""
                    ' ListofAllLedgers is queried once per ledger of the outer loop. The match
                    ' runs over every grid row, not only the rows this ledger added, so rows from
                    ' earlier ledgers are matched again with the same values. Each row whose
                    ' particulars equal a ledger name, ignoring case, gets that ledger's parent in
                    ' cell 8 and primary group in cell 9.
                    Str = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"

                    OrdBook.Open()
                    Dim Dta As New OdbcDataAdapter(Str, OrdBook)
                    ' The connection is opened before Fill and closed right after it, so each pass
                    ' holds the ODBC session only for this one query.
                    Dta.Fill(dtbl)
                    OrdBook.Close()
                    For Each dRowt As DataRow In dtbl.Rows
                        For LoopC As Integer = 0 To DGV_CashAndBank.RowCount - 1
                            If LCase(dRowt(0)) = LCase(DGV_CashAndBank.Rows(LoopC).Cells(1).Value) Then
                                DGV_CashAndBank.Rows(LoopC).Cells(8).Value = dRowt(1)
                                DGV_CashAndBank.Rows(LoopC).Cells(9).Value = dRowt(2)
                            End If
                        Next
                    Next
                Catch ex As System.Exception

                End Try
                Try
                    ' Amount cells are cut down to digits and decimal points so they paste as
                    ' numbers: a debit of -₹ 1,250.50 becomes 1250.50. Cell 4 loses its minus
                    ' first. Cell 5 relies on the character filter alone, which removes any minus
                    ' as well. A Decimal left by payroll merging is turned into text before
                    ' filtering.
                    For LoopC As Integer = 0 To DGV_CashAndBank.Rows.Count - 1
                        If DGV_CashAndBank.Rows(LoopC).Cells(4).Value IsNot Nothing Then
                            DGV_CashAndBank.Rows(LoopC).Cells(4).Value = DGV_CashAndBank.Rows(LoopC).Cells(4).Value.ToString().Replace("-", "")

                            Dim NewStr As String = DGV_CashAndBank.Rows(LoopC).Cells(4).Value
                            ' Replace removes every copy of a rejected character at once. The loop
                            ' walks the unchanged copy myString, so shortening NewStr does not
                            ' disturb the iteration. An empty string is left as it is.
                            If Not NewStr = Nothing Then
                                Dim myString As String = NewStr

                                For Each c As Char In myString
                                    Select Case c
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                            'numbers to add
                                            Exit Select
                                        Case Else
                                            NewStr = NewStr.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_CashAndBank.Rows(LoopC).Cells(4).Value = NewStr
                        End If

                        If DGV_CashAndBank.Rows(LoopC).Cells(5).Value IsNot Nothing Then
                            Dim NewStr As String = DGV_CashAndBank.Rows(LoopC).Cells(5).Value

                            If Not NewStr = Nothing Then
                                Dim myString As String = NewStr

                                For Each c As Char In myString
                                    Select Case c
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                            'numbers to add
                                            Exit Select
                                        Case Else
                                            NewStr = NewStr.Replace(c, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_CashAndBank.Rows(LoopC).Cells(5).Value = NewStr
                        End If

                    Next
                Catch ex As System.Exception

                End Try
                DGV_CashAndBank.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_CashAndBank.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Next
            'Code to check the datagridview row count it greaters then zero data is  available
            If DGV_CashAndBank.RowCount = 0 Then
                ' When no rows were found at all, a new sheet is still added and named the same
                ' way as below, and ShtReadyToAddStatus is set to No. The method ends here without
                ' the grouping step, the column removal or Del_EmpCol.
                ShtReadyToAddStatus = "No"
                GlobalVariable1.EndProgressBar()
                Dim shts As Object

                ' Worksheets.Add given only its After argument places the new sheet right after
                ' the active one and makes it active. That is why every call that follows works on
                ' ActiveSheet.
                shts = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim NewSheetshtName As String = GlobalVariable1.Monthly_ShtName
                Try
                    ' The sheet name comes from ListOfSheetNames applied to Monthly_ShtName and is
                    ' read back from Excel after it is assigned. If either step throws, for
                    ' example because the name is already taken, the current second of the clock
                    ' is appended to SheetFileName. SheetFileName then holds its earlier value if
                    ' ListOfSheetNames itself failed. Org_ShtName keeps the final name for the
                    ' grouping query and the later rename.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(NewSheetshtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_ShtName = SheetFileName
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_ShtName = SheetFileName
                End Try
                Exit Sub
            Else
                ShtReadyToAddStatus = "Yes"

                Dim shts As Object

                shts = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim NewSheetshtName As String = GlobalVariable1.Monthly_ShtName
                Try
                    SheetFileName = GlobalVariable1.ListOfSheetNames(NewSheetshtName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_ShtName = SheetFileName
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_ShtName = SheetFileName
                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                Dim i As Integer
                ' Row 1 receives the grid's column header texts, one per column. The data are
                ' pasted from row 2 onward.
                For i = 0 To DGV_CashAndBank.Columns.Count - 1


                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_CashAndBank.Columns(i).HeaderText.ToString
                Next
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' The data travel through the clipboard as tab-separated Unicode text without
                    ' headers, which Excel splits into cells on paste. The target range matches
                    ' the grid exactly: with 10 columns and 250 rows it runs from A2 to the letter
                    ' ConvertToLetter gives for 10, row 251. Whatever the user had on the
                    ' clipboard is replaced and then cleared.
                    DGV_CashAndBank.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_CashAndBank.SelectAll()

                    'Copy data from datagridview to clipboard
                    Dim dataObj As String = TryCast(DGV_CashAndBank.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)

                    'Paste data from clipboard to Excel
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_CashAndBank.ColumnCount) & DGV_CashAndBank.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                ' Header Bold
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' text does not stretch the sheet. Each column is selected so its width can be
                ' read through Selection.
                For colIndex As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1).select
                Next
                Try
                    ' Columns A, D and E are right-aligned after the left alignment applied to the
                    ' whole used range above. The order matters, because the later setting wins.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As System.Exception

                End Try
                GlobalVariable1.FreezeHeaderRow()
                Try

                    With Globals.ThisAddIn.Application.ActiveSheet
                        ' The Comma style goes on columns E and F, which hold cells 4 and 5 of the
                        ' grid, the Debit and Credit amounts.
                        .Columns("E:F").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End With
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Try
                    ' The file written when direct parsing failed is deleted once the data is on
                    ' the sheet. It is deleted only on this path.
                    If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                        System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            End If
            Try
                If ResponseXML = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("No records found", "T-CAAT",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As System.Exception

            End Try
        Catch ex As System.Exception
            ' An unexpected error during extraction restores screen updating and alerts. Execution
            ' then carries on into the grouping step with whatever Org_ShtName holds.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Dim ClassifiedSheetName As String = Nothing
        Try
            'Put Classify Sheet
            GlobalVariable1.GFName = "CashBank_Duplicates"
            ' GFName, the workbook's full path in s and the query in gREQryStr are assigned before
            ' FrmResultsEarlyBinding. That method takes no arguments and its result is read from
            ' GlobalVariable1.cDs.
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ' The query reads the sheet as a table named after Org_ShtName followed by $ and
            ' groups on all ten columns, taking First of each. Rows identical in every column
            ' therefore merge into one. A voucher that posts to two ticked ledgers, fetched once
            ' per ledger, appears only once in the result.
            Dim strayQuery As String = "SELECT First([pf].[Date]) as [Date],First([pf].[Particulars]) as [Particulars],First([pf].[VchType]) as [VchType], First([pf].[VchNo]) as [VchNo],First([pf].[Debit]) as [Debit],First([pf].[Credit]) as [Credit],First([pf].[PartyLedgerName]) as [PartyLedgerName], First([pf].[Narration]) as [Narration],First([pf].[Parent]) as [Parent],First([pf].[PrimaryGroup]) as [PrimaryGroup] FROM [" + Org_ShtName + "$] pf  Group By [pf].[Date],[pf].[Particulars],[pf].[VchType],[pf].[VchNo],[pf].[Debit],[pf].[Credit], [pf].[PartyLedgerName],[pf].[Narration],[pf].[Parent],[pf].[PrimaryGroup]"
            GlobalVariable1.gREQryStr = strayQuery
            Dim FrmResult As New FrmNavigate
            With FrmResult
                ' If the binding succeeds but the first table of the dataset is empty, the method
                ' ends with a message before any columns are removed and before Del_EmpCol. If it
                ' fails, no export happens, ClassifiedSheetName stays Nothing, and the sort below
                ' fails on the empty sheet name and is skipped.
                If GlobalVariable1.FrmResultsEarlyBinding() = True Then
                    'code to check count value of the dataset from the query
                    If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                        GlobalVariable1.EndProgressBar()

                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    .LoadClassify()

                    .ExportToExcel()
                    ' LoadClassify runs before ExportToExcel. The name of whatever sheet is active
                    ' after the export is taken as the exported sheet's name.
                    ClassifiedSheetName = (Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If

                Try
                    ' Once the export has run, the first sheet is deleted so that its name,
                    ' Org_ShtName, can be given to the exported sheet at 994.
                    If ClassifiedSheetName IsNot Nothing Then Globals.ThisAddIn.Application.Sheets(Org_ShtName).Delete
                    ' If(ClassifiedSheetName, "") turns a missing name into an empty one, so
                    ' Activate throws into the empty Catch.
                    Globals.ThisAddIn.Application.Sheets(If(ClassifiedSheetName, "")).Activate
                Catch ex As System.Exception

                End Try

                'Code to check the first cell is date or not, if not date then it will INSERT ROW as we cant use DateData option
                'with macro using.
                Try

                    ' The header row uses the same ten names in the same order as the query
                    ' aliases, so the sheet has one layout whether or not the export wrote a
                    ' header. When A1 already says Date, only its alignment is reset.
                    If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Date" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .HorizontalAlignment = (Excel.Constants.xlCenter)
                            .VerticalAlignment = (Excel.Constants.xlCenter)
                            .WrapText = False
                            .Orientation = 0
                            .AddIndent = False
                            .IndentLevel = 0
                            .ShrinkToFit = False
                            .ReadingOrder = (Excel.Constants.xlContext)
                            .MergeCells = False
                        End With
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        ' Inserting a row above pushes the exported data down by one row and frees
                        ' row 1 for the headers written next.
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Date"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Particulars"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "VchType"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "VchNo"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Debit"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Credit"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PartyLedgerName"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Narration"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"


                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                        ' The selection runs from A1 to the last filled cell on the right, so
                        ' exactly the header cells become bold and centred.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        With Globals.ThisAddIn.Application.Selection
                            .HorizontalAlignment = (Excel.Constants.xlCenter)
                            .VerticalAlignment = (Excel.Constants.xlBottom)
                            .WrapText = False
                            .Orientation = 0
                            .AddIndent = False
                            .IndentLevel = 0
                            .ShrinkToFit = False
                            .ReadingOrder = (Excel.Constants.xlContext)
                            .MergeCells = False
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    End If
                Catch ex As Exception

                End Try

                Try
                    Dim rCount As Integer = 0
                    ' The last cell comes from UsedRange.Address. For $A$1:$J$251, the part after
                    ' the colon with the dollar signs removed is J251, giving A1:J251 as the sort
                    ' range. A one-cell used range has no colon, so arrA(1) does not exist and the
                    ' sort, widths, Comma style and rename are all skipped through the Catch.
                    rCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim sHeader As String
                    sHeader = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    Dim arrA = sHeader.Split(":")
                    arrA(1) = arrA(1).Replace("$", "")
                    Globals.ThisAddIn.Application.Range("A1:" & arrA(1)).Select()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(If(ClassifiedSheetName, "")).Sort.SortFields.Clear()
                    ' Rows are sorted by Date in A, then VchType in C, then VchNo in D, all
                    ' ascending. Header xlYes keeps row 1 out of the sort. rCount is the used row
                    ' count, so the key ranges end at the last used row when the used range starts
                    ' at row 1.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(If(ClassifiedSheetName, "")).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A" & rCount & ""), SortOn:=XlSortOn.xlSortOnValues,
              Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(If(ClassifiedSheetName, "")).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("C2:C" & rCount & ""), SortOn:=XlSortOn.xlSortOnValues,
                Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(If(ClassifiedSheetName, "")).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D" & rCount & ""), SortOn:=XlSortOn.xlSortOnValues,
                Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(If(ClassifiedSheetName, "")).Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & arrA(1) & ""))
                        .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With

                    Globals.ThisAddIn.Application.Range("H1").Select()
                    ' Column H holds Narration in the ten-column layout. It gets a fixed width of
                    ' 80 with wrapping so that long narrations break into lines.
                    Globals.ThisAddIn.Application.Columns("H:H").ColumnWidth = 80.0
                    Globals.ThisAddIn.Application.Columns("H:H").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .WrapText = True
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = (Excel.Constants.xlContext)
                        .MergeCells = False
                    End With

                    Globals.ThisAddIn.Application.Range("A2").Select()
                    Globals.ThisAddIn.Application.Columns("E:F").Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Range("A2").Select()
                    ' Because the first sheet was deleted after the export, its name Org_ShtName
                    ' is free again and goes to the sorted sheet. The result ends up under the
                    ' name chosen at the start.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Org_ShtName
                Catch ex As System.Exception

                End Try
                Globals.ThisAddIn.Application.Range("A2").Select()
                T_CAAT.ExtensionMethods.ExtensionMethods.DoubleBuffered(FrmResult.DataGridView1, True)
            End With
        Catch ex As System.Exception

        End Try

        Try
            With Globals.ThisAddIn.Application.ActiveSheet.Cells
                .select
            End With

            With Globals.ThisAddIn.Application

                Globals.ThisAddIn.Application.ScreenUpdating = False
                For i As Integer = 15 To 1 Step -1


                    ' Each of the four optional columns, PrimaryGroup, Parent, Narration and
                    ' PartyLedgerName, is kept only when its check box is ticked. The header in
                    ' row 1 is compared with the column name using =.
                    If Chk_Trans_PriGrp_MW2_Cash.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                    End If


                    If Chk_Trans_Parent_MW2_Cash.Checked = False Then

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If

                    If Chk_ShowNarrations_MW2_Cash.Checked = False Then

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                    End If
                    If Chk_PartyLedName_MW2_Cash.Checked = False Then

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "PartyLedgerName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                Next
            End With
        Catch ex As System.Exception

        End Try
        ' Del_EmpCol and closing the progress bar run after the grouping step whether it succeeded
        ' or not, but not when the method has already exited earlier.
        Del_EmpCol()

        GlobalVariable1.EndProgressBar()

    End Sub
End Class
