' Handles the OK button of the bank-book form: voucher data for the listed ledgers is fetched from
' the accounting server and written into Excel worksheets. In per-ledger mode, each ledger takes
' the same path. An XML export request is sent and the reply is cleaned and parsed into rows of
' DGV_Display. Parent and primary-group names can be added over ODBC. The grid is then pasted into
' a new sheet named after the ledger, and opening and closing balance rows can be merged in from a
' temporary sheet. Shared fields such as Ledger, RequestXML, SheetFileName and TblName carry state
' between these steps.
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports System.Xml.Serialization
Imports System.Text.Encoding
Imports System.Security.Cryptography
Imports System.Math
Imports System.Diagnostics
Imports System.Data.Common
Imports System.Data.OleDb
Imports Newtonsoft.Json.JsonConvert
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports System.Net.Http
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.DataTableExtensions
Imports xl = Microsoft.Office.Interop.Excel
Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Excel alerts and screen updating are switched off first, so sheets can be added, deleted and
    ''' pasted into without prompts or redraws. They are switched back on at the normal end of the
    ''' method and on the early date-check exit.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Only the date parts of the two pickers are compared, so times of day are ignored and
        ' equal dates pass. The export request and the balance queries below read
        ' Txt_StartingPeriod and Txt_EndingPeriod, not these pickers.
        If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        'New Changes On 9th Oct 2023
        Try
            ' Every entry of Chk_Grpledger is ticked before processing. The loop over CheckedItems
            ' below and the ledger list written to the activity log therefore cover the whole
            ' list, whatever the user selected. Errors while ticking are ignored.
            For i As Integer = 0 To Chk_Grpledger.Items.Count - 1
                Chk_Grpledger.SetItemChecked(i, True)
            Next
        Catch ex As Exception
        End Try
        'Changes end Here
        If Chk_SeperateWorkSheet.Checked = False Then
            ' In combined-sheet mode the work is handed to SingleWorkSheet. Control then skips the
            ' per-ledger loop and goes on to the shared clean-up, filter and activity-log steps at
            ' the end of the method.
            SingleWorkSheet()
        Else
            Try
                '***********************************************************************************
                '' starting the progress bar
                GlobalVariable1.StartProgressBar1()
                ' Response is declared outside the ledger loop, so after the loop it still holds
                ' the last reply. If the list has no entries the loop body never runs, Response
                ' stays Nothing, and the check after the loop reports that no records were found.
                Dim Response As String = Nothing
                RequestXML = Nothing
                '--
                For Each LedgerItem As Object In Chk_Grpledger.CheckedItems
                    ' Ledger is a shared field, not a local. The sheet-naming code and the balance
                    ' queries later in the same iteration read it, so it must keep the current
                    ' item until the iteration ends.
                    Ledger = LedgerItem.ToString()
                    ' The ledger name goes straight into the XML request, so "&" must become
                    ' "&amp;" or the envelope is not well-formed. Apostrophes and double quotes
                    ' are stripped only when the name also contains "&"; other names keep them.
                    ' The escaped form stays in Ledger and is turned back into "&" when the sheet
                    ' is named and when the balance rows are queried.
                    If Ledger.Contains("&") Then
                        Try
                            Ledger = Ledger.Replace("&", "&amp;")
                            Ledger = Ledger.Replace("'", "")
                            Ledger = Ledger.Replace("""", "")
                        Catch ex As Exception
                        End Try
                    Else
                        Ledger = Ledger
                    End If
                    Try
                        ' The request asks for the voucher collection whose CHILDOF is the current
                        ' ledger, within the two period texts. Each date and the ledger name are
                        ' wrapped in literal double-quote characters inside the element text.
                        ' RequestXML is assigned just before Response_TallyRequest is called with
                        ' no arguments, and the reply is taken from that call's return value.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">""" & Txt_StartingPeriod.Text & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Txt_EndingPeriod.Text & """</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        Response = Nothing
                        Response = Response_TallyRequest()
                        Try
                            ' Every question mark in the reply is removed wherever it occurs,
                            ' including inside names and narrations. When the reply is Nothing,
                            ' Replace throws and the empty handler leaves Response unchanged, so
                            ' the Nothing check below still sees it.
                            Response = Response.Replace("?", "")
                        Catch ex As Exception
                        End Try
                        Try
                            HttpReplace()
                        Catch ex As Exception
                        End Try
                    Catch ex As Exception
                        ' Only an exception from building or sending the request reaches this
                        ' handler, because the Replace and HttpReplace calls have their own empty
                        ' handlers. It stops the whole run, and ledgers not yet processed are
                        ' skipped.
                        EndProgressBar()
                        MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    ' The progress bar is restarted for every ledger because a ledger with no rows
                    ' ends it before the loop moves on.
                    STartProgressBar()
                    ' In VB, comparing a String with Nothing is also true for "". An empty reply
                    ' therefore ends the whole run here, so later ledgers, the filter and the
                    ' final activity-log entry are skipped. Sheets already written for earlier
                    ' ledgers stay in the workbook, and screen updating and alerts are restored.
                    If (Response = Nothing) Then
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End If
                    '''---------------------------------------------------------------------------------------
                    ''Removing line break from response
                    ''Avoiding line break in XML file
                    Try
                        Dim replaceWith As String = ""
                        ' Encoded CR/LF entities are removed so that each grid row stays on one
                        ' line of the tab-separated text later pasted into the sheet. &quot; is
                        ' removed as well, so double quotes disappear from names and narrations.
                        Dim rgx As New Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                        Dim Str As String = Response
                        Dim rslt As String = rgx.Replace(Str, replaceWith)
                        Response = rslt
                    Catch ex As Exception
                    End Try
                    ' The grid is reused for every ledger and is cleared here. A sheet therefore
                    ' receives only the rows of the current ledger; the previous ledger's rows
                    ' were already pasted into that ledger's own sheet.
                    DGV_Display.Rows.Clear()
                    Try
                        Dim MyXMLDoc As XmlDocument
                        MyXMLDoc = New XmlDocument
                        ' With XmlResolver set to Nothing, external resources such as DTDs
                        ' referenced by the reply are not fetched while the document loads.
                        MyXMLDoc.XmlResolver = Nothing
                        Try
                            MyXMLDoc.Load(New StringReader(Response))
                        Catch ex As Exception
                            ' If the reply text does not parse as XML, it is passed to
                            ' GetNewXMLFile and the document is loaded from the fixed file under
                            ' pfFolderPath instead. If that load also fails, the enclosing handler
                            ' skips every voucher of this ledger. The grid stays empty, so no
                            ' sheet is made for the ledger, though its activity entry is still
                            ' written.
                            GetNewXMLFile(Response)
                            MyXMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End Try
                        '''---------------------------------------------------------------------------------------------------
                        Dim MyXMLNodeList As XmlNodeList

                        ' The path starts with a slash, so it is evaluated from the document root
                        ' even though SelectNodes is called on the root element. Each VOUCHER node
                        ' becomes one or more grid rows.
                        MyXMLNodeList = MyXMLDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")
                        ' Grid cells are addressed by index throughout: 0 date, 1 ledger name, 2
                        ' voucher type, 3 voucher number, 4 debit, 5 credit, 6 party name, 7
                        ' narration, 8 parent, 9 primary group and 10 transaction type.
                        For Each MyXMLNode As XmlNode In MyXMLNodeList
                            Dim VoucherDate As String = ""
                            Dim VoucherTypeName As String = ""
                            Dim VoucherNumber As String = ""
                            Dim PartyName As String = ""
                            Dim NarratioN As String = Nothing
                            Dim VDate As String = Nothing
                            ' Isoptional defaults to NO, so a voucher without an ISOPTIONAL
                            ' element keeps its plain voucher number. So does a voucher whose
                            ' earlier fields are missing.
                            Dim Isoptional As String = "NO"
                            'Getting the Date
                            Try
                                ' The four reads share one handler. SelectSingleNode returns
                                ' Nothing for a missing element, and reading InnerText then
                                ' throws, so a missing DATE also leaves type, number and the
                                ' optional flag at their defaults. The flag test ignores case; an
                                ' optional voucher numbered 12 is shown as (Optional)12.
                                VoucherDate = MyXMLNode.SelectSingleNode("DATE").InnerText
                                VoucherTypeName = MyXMLNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                                VoucherNumber = MyXMLNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                                Isoptional = MyXMLNode.SelectSingleNode("ISOPTIONAL").InnerText
                                If LCase(Isoptional) = LCase("Yes") Then
                                    VoucherNumber = "(Optional)" & VoucherNumber
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                ' Party name and narration have their own handlers, so a voucher
                                ' without either still keeps its other fields. A missing narration
                                ' stays Nothing and its cell is left empty.
                                PartyName = MyXMLNode.SelectSingleNode("PARTYNAME").InnerText
                            Catch ex As Exception
                            End Try
                            ''getting Narration
                            Try
                                NarratioN = MyXMLNode.SelectSingleNode("NARRATION").InnerText
                            Catch ex As Exception
                            End Try
                            Try
                                ' The DATE text is read as year, month and day digits: 20230415
                                ' gives day 15, month 04 and year 2023. The CDate result is
                                ' overwritten on the next line. For text of at least eight
                                ' characters, VDate ends as the day, the getMonthName result for
                                ' the month digits and the year, joined by spaces, whether CDate
                                ' succeeds or throws. An empty date skips the block and leaves
                                ' VDate Nothing.
                                If VoucherDate IsNot Nothing AndAlso VoucherDate <> "" Then
                                    VDate = CDate(VoucherDate.Substring(6, 2) & "/" & VoucherDate.Substring(4, 2) & "/" & VoucherDate.Substring(0, 4))
                                    VDate = VoucherDate.Substring(6, 2) + " " + getMonthName(VoucherDate.Substring(4, 2)) + " " + VoucherDate.Substring(0, 4)
                                End If
                            Catch ex As Exception
                                ' When the date text is shorter than eight characters, Substring
                                ' throws again here, outside this block's handler. The enclosing
                                ' handler then ends the voucher loop for the current ledger.
                                VDate = VoucherDate.Substring(6, 2) + " " + getMonthName(VoucherDate.Substring(4, 2)) + " " + VoucherDate.Substring(0, 4)
                            End Try
                            ' Payroll vouchers are laid out from employee pay-head allocations,
                            ' not ledger entries. Every other voucher type goes through the
                            ' ledger-entry branch further down. The test ignores case.
                            If LCase(VoucherTypeName) = LCase("payroll") Then
                                ' RowCountlist is the index of the first row this voucher adds.
                                ' The pay-head name search, the Salary Payable check and the
                                ' balancing totals all start there, so they only look at this
                                ' voucher's rows.
                                Dim RowCountlist As Integer = DGV_Display.RowCount
                                Try
                                    Try
                                        DGV_Display.Refresh()
                                        ' ColumnCount is set to 11 before each row is added, so
                                        ' cell indexes 0 to 10 exist when the row is filled.
                                        DGV_Display.ColumnCount = 11
                                    Catch ex As Exception
                                    End Try
                                    ' The voucher's first row carries the header fields, including
                                    ' the narration, and the first pay head of the first employee
                                    ' is written into it below.
                                    DGV_Display.Rows.Add()
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = NarratioN
                                    ' MyXMLNodeList is reused for the employee and pay-head lists.
                                    ' For Each takes its enumerator when a loop starts, so
                                    ' reassigning the variable does not change the voucher list
                                    ' the outer loop is walking.
                                    MyXMLNodeList = MyXMLNode.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                    Dim Empcnt As Integer = 0
                                    For Each MyXMLNode_Empentries As XmlNode In MyXMLNodeList
                                        ' For the first employee, each pay head gets its own row.
                                        ' For every later employee, a pay head whose name already
                                        ' has a row in this voucher has its amount added to that
                                        ' row; other pay heads get new rows.
                                        If Empcnt = 0 Then
                                            MyXMLNodeList = MyXMLNode_Empentries.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                            Dim Mulcnt As Integer = 0
                                            Dim MLedName As String = ""
                                            Dim MLedAmo As String = ""
                                            For Each MyXMLNode_MulAc As XmlNode In MyXMLNodeList
                                                If Mulcnt = 0 Then
                                                    Try
                                                        'Getting LedgerName and Amount
                                                        MLedName = MyXMLNode_MulAc.SelectSingleNode("PAYHEADNAME").InnerText
                                                        MLedAmo = MyXMLNode_MulAc.SelectSingleNode("AMOUNT").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                                    ' A minus sign marks a debit, written to column 4;
                                                    ' anything else is a credit in column 5. With an
                                                    ' equals sign, only the text after the first one is
                                                    ' kept. For example, 'X = -₹ 1660.00' leaves '
                                                    ' 1660.00' once the debit prefix is removed, and the
                                                    ' digit filter after the grid is filled strips the
                                                    ' leading space. 'X = ₹ 1660.00' gives '1660.00' as
                                                    ' a credit.
                                                    If MLedAmo.Contains("-") Then
                                                        If MLedAmo.Contains("=") Then
                                                            Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                            Dim maincap As String = qry(1)
                                                            maincap = maincap.Replace("-₹ ", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                                        Else
                                                            ' Without an equals sign, every minus sign is
                                                            ' removed, so -1500.00 becomes 1500.00 in the debit
                                                            ' column.
                                                            MLedAmo = MLedAmo.Replace("-", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                                        End If
                                                    Else
                                                        If MLedAmo.Contains("=") Then
                                                            Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                            Dim maincap As String = qry(1)
                                                            maincap = maincap.Replace(" ₹ ", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                                        End If
                                                    End If
                                                Else
                                                    ' Later pay heads of the first employee each get a
                                                    ' new row that repeats the date, type, number and
                                                    ' party name but not the narration.
                                                    Try
                                                        DGV_Display.Refresh()
                                                        DGV_Display.ColumnCount = 11
                                                    Catch ex As Exception
                                                    End Try
                                                    DGV_Display.Rows.Add()
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                                                    Try
                                                        'Getting LedgerName and Amount
                                                        MLedName = MyXMLNode_MulAc.SelectSingleNode("PAYHEADNAME").InnerText
                                                        MLedAmo = MyXMLNode_MulAc.SelectSingleNode("AMOUNT").InnerText
                                                    Catch ex As Exception
                                                    End Try
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                                    If MLedAmo.Contains("-") Then
                                                        If MLedAmo.Contains("=") Then
                                                            Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                            Dim maincap As String = qry(1)
                                                            maincap = maincap.Replace("-₹ ", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                                        Else
                                                            MLedAmo = MLedAmo.Replace("-", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                                        End If
                                                    Else
                                                        If MLedAmo.Contains("=") Then
                                                            Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                            Dim maincap As String = qry(1)
                                                            maincap = maincap.Replace(" ₹ ", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                                        End If
                                                    End If
                                                End If
                                                Mulcnt = Mulcnt + 1
                                            Next

                                        Else
                                            MyXMLNodeList = MyXMLNode_Empentries.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                            Dim Mulcnt As Integer = 0
                                            Dim MLedName As String = ""
                                            Dim MLedAmo As String = ""
                                            For Each MyXMLNode_MulAc As XmlNode In MyXMLNodeList
                                                Try
                                                    'Getting LedgerName and Amount
                                                    MLedName = MyXMLNode_MulAc.SelectSingleNode("PAYHEADNAME").InnerText
                                                    MLedAmo = MyXMLNode_MulAc.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                ' The search covers only this voucher's rows, from
                                                ' RowCountlist to the end. It stops at the first row
                                                ' whose ledger cell matches the pay-head name, and
                                                ' Rowindex keeps that row for the sums below.
                                                Dim LedgerFound As Boolean = False 'For Checking Ledger Name is in DGV
                                                Dim Rowindex As Integer = 0 'To Get Index of Matched Ledger Name
                                                For AddInc As Integer = RowCountlist To DGV_Display.RowCount - 1
                                                    If DGV_Display.Rows(AddInc).Cells(1).Value = MLedName Then
                                                        LedgerFound = True
                                                        Rowindex = AddInc
                                                        Exit For
                                                    Else
                                                        LedgerFound = False
                                                    End If
                                                Next
                                                If LedgerFound = True Then
                                                    If MLedAmo.Contains("-") Then
                                                        If MLedAmo.Contains("=") Then
                                                            Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                            Dim maincap As String = qry(1)
                                                            maincap = maincap.Replace("-₹ ", "")
                                                            ' CDec adds the values without rounding. For example,
                                                            ' 1500.50 plus 1200.00 stores 2700.50, and the cell
                                                            ' then holds a number instead of text.
                                                            DGV_Display.Rows(Rowindex).Cells(4).Value = CDec(DGV_Display.Rows(Rowindex).Cells(4).Value) + CDec(maincap)
                                                        Else
                                                            MLedAmo = MLedAmo.Replace("-", "")
                                                            ' Summing without an equals sign works the same way
                                                            ' after the minus signs are removed. A matched row
                                                            ' that so far held only a credit gets its first
                                                            ' debit here.
                                                            DGV_Display.Rows(Rowindex).Cells(4).Value = CDec(DGV_Display.Rows(Rowindex).Cells(4).Value) + CDec(MLedAmo)
                                                        End If
                                                    Else
                                                        If MLedAmo.Contains("=") Then
                                                            Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                            Dim maincap As String = qry(1)
                                                            maincap = maincap.Replace(" ₹ ", "")
                                                            DGV_Display.Rows(Rowindex).Cells(5).Value = CDec(DGV_Display.Rows(Rowindex).Cells(5).Value) + CDec(maincap)
                                                        Else
                                                            DGV_Display.Rows(Rowindex).Cells(5).Value = CDec(DGV_Display.Rows(Rowindex).Cells(5).Value) + CDec(MLedAmo)
                                                        End If
                                                    End If
                                                Else
                                                    ' A pay head not yet seen for this voucher gets a
                                                    ' new row. Unlike the other added rows, this row is
                                                    ' given no party name.
                                                    Try
                                                        DGV_Display.Refresh()
                                                        DGV_Display.ColumnCount = 11
                                                    Catch ex As Exception
                                                    End Try
                                                    DGV_Display.Rows.Add()
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                                    If MLedAmo.Contains("-") Then
                                                        If MLedAmo.Contains("=") Then
                                                            Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                            Dim maincap As String = qry(1)
                                                            maincap = maincap.Replace("-₹ ", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                                        Else
                                                            MLedAmo = MLedAmo.Replace("-", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                                        End If
                                                    Else
                                                        If MLedAmo.Contains("=") Then
                                                            Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                            Dim maincap As String = qry(1)
                                                            maincap = maincap.Replace(" ₹ ", "")
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                                        Else
                                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                        Empcnt = Empcnt + 1
                                    Next
                                    ''Checking Salary Payble Addedd or Not
                                    Dim SalaryPaybleFound As Boolean = False
                                    ' The comparison ignores case, so a pay head named salary
                                    ' payable in any casing counts as present and no balancing row
                                    ' is added.
                                    For AddInc As Integer = RowCountlist To DGV_Display.RowCount - 1
                                        If LCase(DGV_Display.Rows(AddInc).Cells(1).Value) = LCase("Salary Payable") Then 'because ledger variant is in lower case.
                                            SalaryPaybleFound = True
                                            Exit For
                                        End If
                                    Next
                                    ''If Salary Payable is not found, it is added manually.
                                    If SalaryPaybleFound = False Then
                                        Try
                                            DGV_Display.Refresh()
                                            DGV_Display.ColumnCount = 11
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows.Add()
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                        ' When Salary Payable is missing, a balancing row is
                                        ' added. Its amount is total debits minus total credits of
                                        ' this voucher's rows, e.g. 30000 − 5000 = 25000 credit; a
                                        ' negative difference goes to debit as a positive amount.
                                        ' Empty cells count as 0 through CDec. A zero difference
                                        ' removes the row again.
                                        Dim Dramt As Decimal = 0
                                        Dim Cramt As Decimal = 0
                                        For PayDrCrcnt As Integer = RowCountlist To DGV_Display.RowCount - 1
                                            Dramt = Dramt + CDec(DGV_Display.Rows(PayDrCrcnt).Cells(4).Value)
                                            Cramt = Cramt + CDec(DGV_Display.Rows(PayDrCrcnt).Cells(5).Value)
                                        Next

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = "Salary Payable"
                                        If Dramt - Cramt < 0 Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Cramt - Dramt
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Dramt - Cramt
                                        End If
                                        If Dramt - Cramt = 0 Then
                                            ''If Salary Payale amount is Zero then do not add in DGV
                                            DGV_Display.Rows.RemoveAt(DGV_Display.RowCount - 1)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Else

                                ' Every non-payroll voucher starts with one row holding the header
                                ' fields. The first ledger line found in any of the three lists
                                ' below is written into this row.
                                Try
                                    DGV_Display.Refresh()
                                    DGV_Display.ColumnCount = 11
                                Catch ex As Exception
                                End Try
                                DGV_Display.Rows.Add()

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = NarratioN
                                'XE "For identifying line item data:"
                                MyXMLNodeList = MyXMLNode.SelectNodes("LEDGERENTRIES.LIST")
                                ' Licnt counts ledger lines across LEDGERENTRIES.LIST,
                                ' ALLLEDGERENTRIES.LIST and the inventory accounting allocations
                                ' together. Only the voucher's very first line fills the header
                                ' row; each later line adds a row, whichever list it comes from. A
                                ' voucher with no lines in any list keeps its header row with no
                                ' ledger or amount.
                                Dim Licnt As Integer = 0
                                For Each MyXMLNode_Mul As XmlNode In MyXMLNodeList
                                    ' The first line writes into the header row created above, so
                                    ' no new row is added for it.
                                    If Licnt = 0 Then
                                        Dim MLedName As String = ""
                                        Dim MLedAmo As String = ""
                                        Try
                                            'Getting LedgerName and Amount
                                            MLedName = MyXMLNode_Mul.SelectSingleNode("LEDGERNAME").InnerText
                                            MLedAmo = MyXMLNode_Mul.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                        If MLedAmo.Contains("-") Then
                                            If MLedAmo.Contains("=") Then
                                                Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                Dim maincap As String = qry(1)
                                                maincap = maincap.Replace("-₹ ", "")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                            Else
                                                MLedAmo = MLedAmo.Replace("-", "")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                            End If
                                        Else
                                            If MLedAmo.Contains("=") Then
                                                Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                Dim maincap As String = qry(1)
                                                maincap = maincap.Replace(" ₹ ", "")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_Display.Refresh()
                                            DGV_Display.ColumnCount = 11
                                        Catch ex As Exception
                                        End Try
                                        ' Rows for second and later lines repeat date, type,
                                        ' number and party name but leave the narration empty, so
                                        ' a narration appears once per voucher.
                                        DGV_Display.Rows.Add()

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                                        Dim MLedName As String = ""
                                        Dim MLedAmo As String = ""
                                        Try
                                            'Getting LedgerName and Amount
                                            MLedName = MyXMLNode_Mul.SelectSingleNode("LEDGERNAME").InnerText
                                            MLedAmo = MyXMLNode_Mul.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                        If MLedAmo.Contains("-") Then
                                            If MLedAmo.Contains("=") Then
                                                Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                Dim maincap As String = qry(1)
                                                maincap = maincap.Replace("-₹ ", "")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                            Else
                                                MLedAmo = MLedAmo.Replace("-", "")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                            End If
                                        Else
                                            If MLedAmo.Contains("=") Then
                                                Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                Dim maincap As String = qry(1)
                                                maincap = maincap.Replace(" ₹ ", "")
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                            End If
                                        End If
                                    End If
                                    Licnt = Licnt + 1
                                Next
                                Try
                                    '''---------------------------------------------------------------------------------------------------
                                    'Obtain multiple Ledger Entries
                                    MyXMLNodeList = MyXMLNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                                    For Each MyXMLNode_AllLi As XmlNode In MyXMLNodeList
                                        ' Licnt carries on from the LEDGERENTRIES.LIST loop, so a
                                        ' line here fills the header row only when that list had
                                        ' no entries.
                                        If Licnt = 0 Then
                                            Dim MLedName As String = ""
                                            Dim MLedAmo As String = ""
                                            Try
                                                'Getting LedgerName and Amount
                                                MLedName = MyXMLNode_AllLi.SelectSingleNode("LEDGERNAME").InnerText
                                                MLedAmo = MyXMLNode_AllLi.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                            If MLedAmo.Contains("-") Then
                                                If MLedAmo.Contains("=") Then
                                                    Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                    Dim maincap As String = qry(1)
                                                    maincap = maincap.Replace("-₹ ", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                                Else
                                                    MLedAmo = MLedAmo.Replace("-", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                                End If
                                            Else
                                                If MLedAmo.Contains("=") Then
                                                    Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                    Dim maincap As String = qry(1)
                                                    maincap = maincap.Replace(" ₹ ", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                                End If
                                            End If
                                            Dim TransType As String = Nothing
                                            Try
                                                TransType = MyXMLNode_AllLi.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = TransType
                                        Else
                                            Try
                                                DGV_Display.Refresh()
                                                DGV_Display.ColumnCount = 11
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows.Add()

                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                                            Dim MLedName As String = ""
                                            Dim MLedAmo As String = ""
                                            Try
                                                'Getting LedgerName and Amount
                                                MLedName = MyXMLNode_AllLi.SelectSingleNode("LEDGERNAME").InnerText
                                                MLedAmo = MyXMLNode_AllLi.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                            If MLedAmo.Contains("-") Then
                                                If MLedAmo.Contains("=") Then
                                                    Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                    Dim maincap As String = qry(1)
                                                    maincap = maincap.Replace("-₹ ", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                                Else
                                                    MLedAmo = MLedAmo.Replace("-", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                                End If
                                            Else
                                                If MLedAmo.Contains("=") Then
                                                    Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                    Dim maincap As String = qry(1)
                                                    maincap = maincap.Replace(" ₹ ", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                                End If
                                            End If
                                            Dim TransType As String = Nothing
                                            Try
                                                TransType = MyXMLNode_AllLi.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = TransType
                                        End If
                                        Licnt = Licnt + 1

                                    Next
                                Catch ex As Exception
                                End Try

                                'One More If condition for item items in the line
                                'XE "For identifying inventory item data:"
                                Try
                                    ' Inventory vouchers hold their ledger postings under each
                                    ' inventory entry's accounting allocations. These lines add
                                    ' debit or credit rows like the others, but record no
                                    ' transaction type.
                                    MyXMLNodeList = MyXMLNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                    For Each MyXMLNode_Inv As XmlNode In MyXMLNodeList
                                        ' Licnt is still counting from both earlier lists, so an
                                        ' inventory line fills the header row only when the
                                        ' voucher has no other ledger lines.
                                        If Licnt = 0 Then
                                            Dim MLedName As String = ""
                                            Dim MLedAmo As String = ""
                                            Try
                                                'Getting LedgerName and Amount
                                                MLedName = MyXMLNode_Inv.SelectSingleNode("LEDGERNAME").InnerText
                                                MLedAmo = MyXMLNode_Inv.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                            If MLedAmo.Contains("-") Then
                                                If MLedAmo.Contains("=") Then
                                                    Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                    Dim maincap As String = qry(1)
                                                    maincap = maincap.Replace("-₹ ", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                                Else
                                                    MLedAmo = MLedAmo.Replace("-", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                                End If
                                            Else
                                                If MLedAmo.Contains("=") Then
                                                    Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                    Dim maincap As String = qry(1)
                                                    maincap = maincap.Replace(" ₹ ", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                                End If
                                            End If
                                        Else
                                            Try
                                                DGV_Display.Refresh()
                                                DGV_Display.ColumnCount = 11
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyName
                                            Dim MLedName As String = ""
                                            Dim MLedAmo As String = ""
                                            Try
                                                'Getting LedgerName and Amount
                                                MLedName = MyXMLNode_Inv.SelectSingleNode("LEDGERNAME").InnerText
                                                MLedAmo = MyXMLNode_Inv.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = MLedName
                                            If MLedAmo.Contains("-") Then
                                                If MLedAmo.Contains("=") Then
                                                    Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                    Dim maincap As String = qry(1)
                                                    maincap = maincap.Replace("-₹ ", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = maincap
                                                Else
                                                    MLedAmo = MLedAmo.Replace("-", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = MLedAmo
                                                End If
                                            Else
                                                If MLedAmo.Contains("=") Then
                                                    Dim qry As String() = MLedAmo.Split(New Char() {"="c})
                                                    Dim maincap As String = qry(1)
                                                    maincap = maincap.Replace(" ₹ ", "")
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = maincap
                                                Else
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = MLedAmo
                                                End If
                                            End If
                                        End If

                                        Licnt = Licnt + 1
                                    Next
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    ''--------------------------------------------------------
                    If Chk_Trans_Parent.Checked = True Or Chk_Trans_PriGrp.Checked = True Then
                        Try
                            Dim Tally_Conn As New OdbcConnection
                            Dim Get_Balance_Table As New DataTable
                            Try
                                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so
                                ' the DSN that matches the process bitness is used.
                                If IntPtr.Size = 4 Then ' 32 bit
                                    '//Taking latest ODBC 32bit//		
                                    Tally_Conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                                ElseIf IntPtr.Size = 8 Then ' 64 bit
                                    '//Taking latest ODBC 64bit//		
                                    Tally_Conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                                End If
                            Catch Ex As Exception

                            End Try
                            Dim ComboBoxBalTotalName As String
                            ComboBoxBalTotalName = ""
                            ' The query returns one row per ledger with its name, parent and
                            ' primary group, in that column order. The matching loop below reads
                            ' these by position.
                            ComboBoxBalTotalName = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                            ' The connection is closed in Finally even when filling the table
                            ' fails. Any failure in this lookup is ignored and leaves columns 8
                            ' and 9 empty.
                            Tally_Conn.Open()
                            Try
                                Dim da As New OdbcDataAdapter(ComboBoxBalTotalName, Tally_Conn)
                                da.Fill(Get_Balance_Table)
                            Finally
                                Tally_Conn.Close()
                            End Try
                            ' Every ledger row is compared with every grid row, ignoring case, so
                            ' the work grows with ledgers times rows. A grid row whose name
                            ' matches no ledger keeps empty parent and primary-group cells.
                            For Each dr_Balance_Table As DataRow In Get_Balance_Table.Rows
                                For CheckParetRow As Integer = 0 To DGV_Display.RowCount - 1
                                    If LCase(dr_Balance_Table(0)) = LCase(DGV_Display.Rows(CheckParetRow).Cells(1).Value) Then
                                        DGV_Display.Rows(CheckParetRow).Cells(8).Value = dr_Balance_Table(1)
                                        DGV_Display.Rows(CheckParetRow).Cells(9).Value = dr_Balance_Table(2)
                                    End If
                                Next
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                    ''Make Debit amount as Positive Value
                    'BankTrans GV
                    Try
                        ' Debit cells lose their minus signs, then every character that is not a
                        ' digit or a dot, so ' 1,660.00' becomes '1660.00'. Values summed as
                        ' Decimal are turned back into text here. A cell whose text has no digits
                        ' or dots ends as an empty string.
                        For i As Integer = 0 To DGV_Display.Rows.Count - 1
                            If DGV_Display.Rows(i).Cells(4).Value IsNot Nothing Then
                                DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                                Dim A As String = DGV_Display.Rows(i).Cells(4).Value
                                If A <> Nothing Then
                                    Dim sb4 As New StringBuilder(A)
                                    ' The loop walks a copy of the original text while A shrinks.
                                    ' Each Replace removes every occurrence of that character at
                                    ' once, so later repeats of it change nothing.
                                    For Each c As Char In sb4.ToString
                                        Select Case c
                                            Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                            Case Else
                                                A = A.Replace(c, String.Empty)
                                        End Select
                                    Next
                                End If
                                ' The filtered text replaces the cell value even when it has
                                ' become empty.
                                DGV_Display.Rows(i).Cells(4).Value = A
                            End If
                            ' Credit cells get the same digit-and-dot filter. No separate minus
                            ' removal is needed because the filter drops minus signs too.
                            If DGV_Display.Rows(i).Cells(5).Value IsNot Nothing Then
                                Dim B As String = DGV_Display.Rows(i).Cells(5).Value
                                If B <> Nothing Then
                                    Dim sb5 As New StringBuilder(B)
                                    ''Here StringBuilder class will remove special characters
                                    For Each d As Char In sb5.ToString
                                        Select Case d
                                            Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                            Case Else
                                                B = B.Replace(d, String.Empty)
                                        End Select
                                    Next
                                End If
                                DGV_Display.Rows(i).Cells(5).Value = B
                            End If
                        Next
                    Catch ex As Exception
                    End Try


                    '--------------------------------------------------------------------------------------
                    DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    'Activity Log Entry.
                    ''Get CompanyName    
                    GFName = "BankTrans"
                    ' The activity entry for this ledger is written before the empty-grid check,
                    ' so a ledger with no vouchers is still logged. The ALg and ActivityLog fields
                    ' are filled just before TCAAT_AddTo_Table is called.
                    Try
                        GetCompanyName()
                    Catch ex As Exception
                    End Try
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ' The workbook and sheet names are read from whatever is active now. The
                        ' ledger sheet is only added after this entry, so this is still the
                        ' previously active sheet.
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try
                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try
                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try
                    ALgReintFld = "Bank Transactions"
                    TCAAT_AddTo_Table(1)
                    ' A ledger with no rows gets no sheet and no balance rows. The progress bar is
                    ' ended and the loop moves to the next ledger.
                    If DGV_Display.RowCount = 0 Then
                        EndProgressBar()
                        Continue For
                    End If
                    Dim oSheet As Object
                    ' The second positional argument of Worksheets.Add is After, so the new sheet
                    ' is placed right after the active sheet and becomes the active one. All
                    ' following sheet work goes through ActiveSheet.
                    oSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), , )
                    Dim SheetNamePart As String = GFName
                    Try
                        ' SheetFileName is a shared field. The balance step below selects the
                        ' ledger sheet again by this name, so it has to match the name the sheet
                        ' actually received.
                        SheetFileName = ListOfSheetNames(SheetNamePart)
                        ''Change 16th Aug 2023
                        Try
                            ' The sheet name comes from the ledger. "&amp;" is turned back into
                            ' "&", "/" becomes "_", and spaces are removed, e.g. "Main Bank A/c"
                            ' becomes "MainBankA_c". Names are cut to 31 characters, the Excel
                            ' limit. Substring throws for shorter names, and the full name is then
                            ' kept.
                            SheetFileName = Ledger.Replace("&amp;", "&")
                            SheetFileName = SheetFileName.Replace("/", "_")
                            SheetFileName = SheetFileName.Replace(" ", "")
                            Try
                                SheetFileName = SheetFileName.Substring(0, 31)
                            Catch ex As Exception
                                SheetFileName = SheetFileName
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                        Catch ex As Exception
                            ' This fallback runs when Excel rejects the name, for example because
                            ' another sheet already has it. It keeps at most 20 characters and
                            ' appends the current millisecond, so MainBankA_c becomes something
                            ' like MainBankA_c_347, never more than 24 characters. If this also
                            ' fails, the outer handler leaves the sheet with the name Excel gave
                            ' it.
                            SheetFileName = Ledger.Replace("&amp;", "&")
                            SheetFileName = SheetFileName.Replace("/", "_")
                            SheetFileName = SheetFileName.Replace(" ", "")
                            Try
                                SheetFileName = SheetFileName.Substring(0, 20)
                            Catch ex1 As Exception
                                SheetFileName = SheetFileName
                            End Try
                            SheetFileName = SheetFileName & "_" & Now.Millisecond
                            Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                        End Try
                    Catch ex As Exception
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try
                    ' Row 1 receives the grid's column header texts. The clipboard copy below
                    ' excludes headers, so the data starts in row 2.
                    For colCnt As Integer = 0 To DGV_Display.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, colCnt + 1) = DGV_Display.Columns(colCnt).HeaderText.ToString
                    Next

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()

                    ' GetClipboardContent gives the selected cells as tab-separated Unicode text
                    ' with one line per row. Placing it on the clipboard and pasting into the
                    ' sheet fills all cells in one operation instead of cell by cell. Whatever the
                    ' user had on the clipboard is replaced and then cleared.
                    Dim enc As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(enc, TextDataFormat.UnicodeText)
                    ' The target starts at A2, spans as many columns as the grid and has RowCount
                    ' rows. For example, 11 columns and 40 rows end at row 41, in the column that
                    ' ConvertToLetter returns for 11.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Paste()
                    Clipboard.Clear()

                    releaseObject1(oSheet)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    ' Formatting here applies to the new ledger sheet, which is active since
                    ' Worksheets.Add.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft 'changed to left align if cell contains only numbers then automaticalllt gets right align
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    ' Selecting row 2 before turning on FreezePanes freezes everything above it,
                    ' so the header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter 'center vertically
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'center horizontally   
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Dim cnt1

                    ' After autofit, any used column wider than 80 is capped at 80 and wrapped, so
                    ' long narrations do not stretch the sheet.
                    For cnt1 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt1 + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt1 + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, cnt1 + 1).select
                    Next
                    Try
                        '''Cell Alignment
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Cells(1, 1).select
                    Catch ex As Exception
                    End Try
                    'Then Apply the Formating
                    Try
                        ' The Comma style gives the debit and credit columns E and F a number
                        ' format with separators.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    'To Delete the No-Header Column
                    'This Avilable to the all the columns

                    Try
                        ' Columns are checked from 15 down to 1, so deleting a column never shifts
                        ' an unchecked column into an index already passed. Within one step, the
                        ' checks after a deletion read the column that moved into the same index.
                        ' A header must match exactly, such as Parent, Narration or Trans_Type, to
                        ' be removed when its option is off.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Dim LastColNumber As Integer, TypeColNo As Object
                        For LastColNumber = 15 To 1 Step -1
                            ''checking PriamryGroup
                            If Chk_Trans_PriGrp.Checked = False Then
                                TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LastColNumber)
                                If TypeColNo.Value = "PrimaryGroup" Then
                                    TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Columns(LastColNumber)
                                    TypeColNo.Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            End If
                            ''checking Parent
                            If Chk_Trans_Parent.Checked = False Then
                                TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LastColNumber)
                                If TypeColNo.Value = "Parent" Then
                                    TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Columns(LastColNumber)
                                    TypeColNo.Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            End If
                            ''Checking Narration
                            If Chk_ShowNarrations.Checked = False Then
                                TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LastColNumber)
                                If TypeColNo.Value = "Narration" Then
                                    TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Columns(LastColNumber)
                                    TypeColNo.Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            End If
                            ''Checking Partyledger
                            If Chk_PartyLedName.Checked = False Then
                                TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LastColNumber)

                                If TypeColNo.Value = "PartyLedgerName" Then
                                    TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Columns(LastColNumber)
                                    TypeColNo.Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            End If
                            ''checking partytype
                            If Chk_TransType.Checked = False Then
                                TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, LastColNumber)
                                If TypeColNo.Value = "Trans_Type" Then
                                    TypeColNo = Globals.ThisAddIn.Application.ActiveSheet.Columns(LastColNumber)
                                    TypeColNo.Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Try
                        ' The fallback XML file is removed after each ledger, so the next ledger
                        ' does not find the previous copy at that path.
                        If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                            File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try
                    Try

                    Catch ex As Exception
                    End Try
#Region "Get Trail Balance"
                    ' With the balance option ticked, opening and closing balance rows for this
                    ' ledger are built on a temporary sheet. They are then appended under the
                    ' voucher rows of the ledger sheet, and all rows are sorted together.
                    If Chk_BBOBCB.Checked = True Then
                        Dim LastRowNum As Integer
                        ' LastRowNum is the first row below the pasted data, counting the header
                        ' in row 1. The balance rows are pasted there later.
                        LastRowNum = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1 'Because AddinSheet'start row is not A1; we might Use data TextImport Wizard
                        ' ''Running macro to get the Trail Balance
                        Dim LedPastrDate, LedPresentDate As String
                        LedPastrDate = Nothing
                        LedPresentDate = Nothing
                        LedPastrDate = Trim(Txt_StartingPeriod.Text)
                        LedPresentDate = Trim(Txt_EndingPeriod.Text)
                        Dim FindCriteriaStart As String = Nothing
                        Dim FindCriteriaCurr As String = Nothing
                        ''Trial Balance Sheet Named as "TrialBalance"
                        FindCriteriaStart = "'" & Txt_StartingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'OB' as [VrcType],' ' as [VrcNo], $OpeningBalance,' ' as Debit,' ' as Credit" ''OB-OpeningbAlance
                        FindCriteriaCurr = "'" & Txt_EndingPeriod.Text & "' as [Date] ,$Name as [Ledger Name],'CB' as [VrcType],' ' as [VrcNo], $_ClosingBalance,' ' as Debit, ' ' as Credit"
                        Dim cn As Object = Nothing
                        Try
                            Dim rs As Object = Nothing
                            Dim StartRowPos As Integer = 1
                            Dim LastRowArg As Integer

                            Try
                                ' Create the Recordset connection
                                If IntPtr.Size = 4 Then ' 32 bit
                                    cn = CreateObject("ADODB.Connection")
                                    cn.Open("DSN=TallyODBC_9000;")
                                ElseIf IntPtr.Size = 8 Then ' 64 bit
                                    cn = CreateObject("ADODB.Connection")
                                    'REQUIRED TO USE 64 BIT DSN
                                    cn.Open("DSN=TallyODBC64_9000;")
                                End If
                            Catch
                                EndProgressBar()
                                Globals.ThisAddIn.Application.ScreenUpdating = True
                                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End Try

                            Try
                                rs = CreateObject("ADODB.Recordset")

                                rs.CursorLocation = 3
                                Try
                                    ' Rb_All fetches the opening row whatever the balance.
                                    ' Rb_Greater adds $OpeningBalance > 0, so a ledger whose
                                    ' opening balance is zero or negative gets no opening row. In
                                    ' the name, &amp; is turned back into & and each apostrophe is
                                    ' doubled for the quoted literal, so Owner's A/c becomes
                                    ' 'Owner''s A/c'. Errors opening the recordset are ignored
                                    ' here.
                                    If Rb_All.Checked = True Then
                                        rs.Open("Select " & FindCriteriaStart & " from  Ledger Where $Name = '" & Ledger.Replace("&amp;", "&").Replace("'", "''") & "'", cn, 1, 3)
                                    ElseIf Rb_Greater.Checked = True Then
                                        rs.Open("Select " & FindCriteriaStart & " from  Ledger Where $Name = '" & Ledger.Replace("&amp;", "&").Replace("'", "''") & "' And $OpeningBalance > 0", cn, 1, 3)
                                    End If
                                Catch ex As Exception
                                End Try
                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try
                            Catch
                                EndProgressBar()
                                Globals.ThisAddIn.Application.ScreenUpdating = True
                                ' A failure creating the recordset ends the run the same way as a
                                ' failed connection. HttpReplace errors have their own handler and
                                ' do not reach this one.
                                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End Try

                            Try
                                HttpReplace()
                            Catch ex As Exception
                            End Try
                            ' Sheets.Add without arguments inserts the temporary sheet before the
                            ' active ledger sheet and makes it active. If the name TrailBalance is
                            ' taken, the current second is appended, as in TrailBalance_42.
                            ' TblName keeps whichever name was used so the sheet can be deleted
                            ' later.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, , , )
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Name = "TrailBalance"
                                TblName = "TrailBalance"
                            Catch ex As Exception
                                TblName = "TrailBalance_" & Now.Second
                                Globals.ThisAddIn.Application.ActiveSheet.Name = TblName
                            End Try
                            Try
                                Delimiters()
                            Catch ex As Exception
                            End Try
                            ' The query table writes the recordset's field names into row 1 and
                            ' the opening row or rows below them.
                            With Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                                .Refresh()
                            End With
                            Try
                                rs = CreateObject("ADODB.Recordset")
                                rs.CursorLocation = 3
                                ' The closing query has no Rb_Greater filter, so a closing-balance
                                ' row is requested for the ledger in both modes.
                                rs.Open("Select " & FindCriteriaCurr & " from  Ledger Where $Name ='" & Ledger.Replace("&amp;", "&").Replace("'", "''") & "'", cn, 1, 3)
                                Try
                                    HttpReplace()
                                Catch ex As Exception
                                End Try
                            Catch
                                EndProgressBar()
                                Globals.ThisAddIn.Application.ScreenUpdating = True
                                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End Try

                            ''To Add the Data To Current Work
                            LastRowArg = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1 'Because AddinSheet'start row is not A1; we might Use data TextImport Wizard

                            ' The closing rows are written directly under the opening rows,
                            ' starting with their own header row at LastRowArg. That header row is
                            ' deleted below, which moves the closing rows up to start at
                            ' LastRowArg.
                            With Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRowArg & ""))
                                cDs = New DataSet
                                .Refresh()
                            End With
                            ' Both recordsets are already copied to the sheet, so the connection
                            ' is closed here. Setting cn to Nothing stops the Finally block from
                            ' closing it a second time.
                            cn.Close()
                            cn = Nothing
                            Try
                                Dim sDate As Date
                                Dim eDate As Date
                                ' StartDate1 and EndDate1 are shared values converted with CDate.
                                ' They replace the literal period text in the date column of the
                                ' opening and closing rows.
                                sDate = CDate(StartDate1)
                                eDate = CDate(EndDate1)

                                Globals.ThisAddIn.Application.DisplayAlerts = False
                                Globals.ThisAddIn.Application.Cells(1, 1).Select()
                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                                ' Dollar signs are stripped from the header row, from A1 to the
                                ' last filled cell on its right, so field names taken from $
                                ' expressions lose the sign.
                                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                                SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                               ReplaceFormat:=False)

                                Globals.ThisAddIn.Application.Rows(LastRowArg & ":" & LastRowArg).Select()
                                Globals.ThisAddIn.Application.Selection.entirerow.delete(Shift:=Excel.XlDirection.xlUp)

                                Dim tmpRw As Integer
                                ' tmpRw is the number of used rows after the delete, so the loop
                                ' covers every data row under the header.
                                tmpRw = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                                ' Rows before LastRowArg are opening rows and get sDate; rows from
                                ' LastRowArg on are closing rows and get eDate. With one opening
                                ' row, the header is in row 1, the opening row in 2, the closing
                                ' header in 3 and the closing row in 4. After the delete the
                                ' closing row sits in 3, so row 2 gets sDate and row 3 gets eDate.
                                For r As Integer = 2 To tmpRw
                                    If r < LastRowArg Then
                                        Globals.ThisAddIn.Application.Cells(r, 1).value = sDate
                                    Else
                                        Globals.ThisAddIn.Application.Cells(r, 1).value = eDate
                                    End If
                                    Try
                                        ' A positive balance in column 5 becomes a credit in
                                        ' column 7; anything else becomes a debit in column 6,
                                        ' using its absolute value. For example, -25000 gives
                                        ' debit 25000 and credit 0, and 12000 gives credit 12000
                                        ' and debit 0. A row whose balance cannot be compared is
                                        ' left as it is.
                                        If Globals.ThisAddIn.Application.Cells(r, 5).value > 0 Then
                                            Globals.ThisAddIn.Application.Cells(r, 7).value = Globals.ThisAddIn.Application.Cells(r, 5).value
                                            Globals.ThisAddIn.Application.Cells(r, 6).value = 0
                                        Else
                                            Globals.ThisAddIn.Application.Cells(r, 7).value = 0
                                            Globals.ThisAddIn.Application.Cells(r, 6).value = Abs(Globals.ThisAddIn.Application.Cells(r, 5).value)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                                ' Deleting the balance column moves debit and credit into columns
                                ' E and F, matching the ledger sheet.
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(5).EntireColumn.Delete()
                                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft 'changed to left align if cell contains only numbers then automaticalllt gets right align
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter 'center vertically
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter 'center horizontally   
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                                Dim BCLRngName As String
                                ' The used-range address with $A$1 replaced by $A$2 gives the data
                                ' block without its header, so $A$1:$F$3 becomes $A$2:$F$3. That
                                ' block is sorted by its second column, the ledger name.
                                BCLRngName = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                                BCLRngName = BCLRngName.Replace("$A$1", "$A$2")
                                Globals.ThisAddIn.Application.ActiveSheet.range(BCLRngName).select()
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With


                                Globals.ThisAddIn.Application.Cells(1, 1).select()
                                BCLRngName = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                                BCLRngName = BCLRngName.Replace("$A$1", "$A$2")
                                Globals.ThisAddIn.Application.ActiveSheet.range(BCLRngName).select()
                                ' The balance rows are copied without their header and pasted into
                                ' the sheet named SheetFileName, starting at LastRowNum, the first
                                ' row below the voucher rows.
                                Globals.ThisAddIn.Application.Selection.Copy()
                                Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastRowNum & "").Select()
                                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                                ' The combined block on the ledger sheet, header excluded, is
                                ' sorted by ledger name in column B before the final sort.
                                BCLRngName = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.address
                                BCLRngName = BCLRngName.Replace("$A$1", "$A$2")
                                Globals.ThisAddIn.Application.ActiveSheet.range(BCLRngName).select()
                                With Globals.ThisAddIn.Application.ActiveSheet.Sort
                                    .SortFields.Clear()
                                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Selection.Columns(2), Order:=Excel.XlSortOrder.xlAscending)
                                    .SetRange(Globals.ThisAddIn.Application.Selection)
                                    .Apply()
                                End With

                                Dim rng As String
                                rng = Globals.ThisAddIn.Application.ActiveSheet.usedRange.address
                                rng = rng.Replace("$", "")
                                Dim rng1 As String() = rng.Split(":")
                                Try
                                    ' The final sort covers the whole sheet with a header row,
                                    ' keyed on column A and then column D. Rows end up ordered by
                                    ' date and then by voucher number, and the balance rows are
                                    ' placed among the voucher rows by their dates.
                                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName)
                                        .Sort.SortFields.Clear()
                                        .Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=xl.XlSortDataOption.xlSortNormal)
                                        .Sort.SortFields.Add(key:=Globals.ThisAddIn.Application.Range("D2:D1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=xl.XlSortDataOption.xlSortNormal)
                                        With .Sort
                                            .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                                            .Header = xl.XlYesNoGuess.xlYes
                                            .MatchCase = False
                                            .Orientation = Excel.Constants.xlBoth 'xlTopToBottom
                                            .SortMethod = Excel.XlSortMethod.xlPinYin
                                            .Apply()
                                        End With
                                    End With

                                Catch ex As Exception
                                End Try
                                Try

                                    ' The format of A2 is pasted over all of column A, header
                                    ' included, so every date cell shares one format after voucher
                                    ' and balance rows are mixed.
                                    Globals.ThisAddIn.Application.Range("A2").Select()
                                    Globals.ThisAddIn.Application.Selection.Copy()

                                    Globals.ThisAddIn.Application.Range("A1:A1048576").Select()

                                    Globals.ThisAddIn.Application.Selection.PasteSpecial(xl.XlPasteType.xlPasteFormats, xl.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, False)

                                    Globals.ThisAddIn.Application.CutCopyMode = False
                                    Globals.ThisAddIn.Application.Range("A2").Select()

                                Catch ex As Exception
                                End Try
                                ' DisplayAlerts is off, so deleting the temporary sheet named
                                ' TblName asks for no confirmation. The ledger sheet is then
                                ' selected again for the final formatting.
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TblName).delete
                                Globals.ThisAddIn.Application.Sheets(SheetFileName).Select()
                                Globals.ThisAddIn.Application.Cells(1, 1).select()
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                    Globals.ThisAddIn.Application.Cells(1, 1).select
                                Catch ex As Exception
                                End Try
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                                Catch ex As Exception
                                End Try
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                                Catch ex As Exception
                                End Try

                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                            Catch ex As Exception
                                ' Errors during the balance formatting only end the progress bar,
                                ' and the run continues with the next ledger.
                                EndProgressBar()
                            End Try
                        Catch ex As Exception
                            EndProgressBar()
                        Finally
                            Try
                                ' This runs on every exit from the balance section, including the
                                ' Exit Sub paths above. cn is Nothing when the connection was
                                ' already closed normally.
                                If cn IsNot Nothing Then cn.Close()
                            Catch
                            End Try
                        End Try
                    End If

#End Region

                Next
                ''--------------------------------------------------------------------------------------------
                '''Adding Filter
                Try
                    ' These helpers run once, after every ledger sheet exists.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                'setting focus on top left hand corner
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Try
                    ' Inside the loop, a Nothing reply already ends the method. This test
                    ' therefore sees Response as Nothing only when the list held no ledgers and
                    ' the loop body never ran.
                    If (Response = Nothing) Then
                        EndProgressBar()
                        MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' The form is closed here, and the method returns before the shared
                        ' clean-up steps and the final activity entry.
                        Me.Close()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any unhandled error in per-ledger mode lands here. Alerts and screen updating
                ' are restored, and the method continues with the shared steps below.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        End If

        ' These steps run in both combined-sheet and per-ledger mode.
        Delete_DupHeader()
        Try
            ' Add_ParentPriGrp_OBCB is called only when parent, primary group and balance rows
            ' were all requested.
            If Chk_Trans_Parent.Checked = True And Chk_Trans_PriGrp.Checked = True And Chk_BBOBCB.Checked = True Then
                Call Add_ParentPriGrp_OBCB()
            End If
        Catch ex As Exception
        End Try
        Call Del_EmpCol()
        Try
            ' Errors from the filter step are ignored, so the activity entry below is still
            ' written.
            Call Add_Filter()
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception
        End Try

        GFName = "BankTrans"
        Try
            EmptyAuditLogVariables()
            Dim Cri As String = Nothing
            Dim AuditFlds As String = Nothing
            ' The logged period bounds are the text-box values, not the date pickers checked at
            ' the start.
            gReMinVal = Txt_StartingPeriod.Text
            gReMaxVal = Txt_EndingPeriod.Text
            Try
                'this is to convert selected items into comma separated value
                AuditFlds = Nothing
                ' Every item was ticked at the start, so the logged ledger list is the full list,
                ' such as Bank A,Bank B once the trailing comma is trimmed. TrimEnd also removes
                ' commas that end the last name itself. With no items, AuditFlds stays Nothing,
                ' TrimEnd throws, and the empty handler leaves it Nothing.
                For Each listItem As Object In Chk_Grpledger.CheckedItems
                    AuditFlds = AuditFlds & listItem.ToString() & ","
                Next
                AuditFlds = AuditFlds.TrimEnd(",")
            Catch ex As Exception

            End Try

            ' Cri lists the ticked display options in a fixed order. For example, narrations plus
            ' parent give BankBook_Narration,Parent. Cri stays Nothing when no option is ticked.
            If Chk_ShowNarrations.Checked = True Then
                Cri = Cri & "BankBook_Narration" & ","
            End If
            If Chk_PartyLedName.Checked = True Then
                Cri = Cri & "BankBook_PartyLedgerName" & ","
            End If
            If Chk_Trans_Parent.Checked = True Then
                Cri = Cri & "Parent" & ","
            End If
            If Chk_Trans_PriGrp.Checked = True Then
                Cri = Cri & "PrimaryGroup" & ","
            End If
            If Chk_TransType.Checked = True Then
                Cri = Cri & "TransType" & ","
            End If
            If Chk_BBOBCB.Checked = True Then
            End If

            If Cri IsNot Nothing Then Cri = Cri.TrimEnd(",")
            'Getting Tally Company Name
            GetCompanyName()
            GFName = "BankTrans"
            ''Above Section Handling the Functionality of "CreateActivitylogEntryold(1)" GrasSub
            ''------------------------------------------------------------------------------------
            ALgReFirstFld = gReFirstFld
            gReintFld = Cri
            ALgReCondtoDisp = AuditFlds
            ALgReMinVal = gReMinVal
            ALgReMaxVal = gReMaxVal
            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception
            End Try
            Try
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
            End Try
            Try
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try
            ALgReintFld = "Bank Transactions"
            ' This is a separate entry for the whole run. In per-ledger mode, entries for each
            ' ledger were already written inside the loop.
            TCAAT_AddTo_Table(1)
            'Activitylog entry complted
        Catch ex As Exception
        End Try

        ' The form is closed and disposed before alerts and screen updating are restored. The
        ' Excel application is still reached through Globals after the form is gone.
        EndProgressBar()
        Me.Close()
        Me.Dispose()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
