' Pulls vouchers for the ticked ledgers from Tally through its XML export request, turns each
' voucher into grid rows (one per ledger entry, or per pay head for payroll vouchers), adds each
' ledger's parent and primary group from Tally's ODBC interface, and writes the grid to a new
' Excel worksheet. DGV_CashAndBank is the shared buffer: it is cleared once, filled across every
' selected ledger, cleaned, and then copied through the clipboard onto the sheet. That sheet is
' then queried with a GROUP BY over all ten columns, which collapses rows that are identical in
' every column. FrmNavigate exports that result, the result replaces the first sheet and takes its
' name, and columns for unticked options are deleted. Excel alerts and screen updating are
' switched off at the start. State passes between steps through GlobalVariable1 and through class
' members such as Ledger, SheetFileName and Org_ShtName.
Imports System.Xml
Imports System.Windows.Forms.TextBox
Imports System.IO
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Net.Http
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports T_CAAT.ExtensionMethods

Partial Public Class Frm_CashBankTransation
    Inherits Form

    Private Sub CashAndBankTransactions_MW()

        ' Alerts are turned off so the later sheet delete and renames run without Excel prompts.
        ' This method sets both settings back to True only in the catch of the main block, and
        ' turns screen updating back on only on the "No records found" path.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try


            ' When "All" is chosen, every item in the list is ticked first, so the loop over
            ' CheckedItems below covers every ledger. "Specific" requires at least one ticked item
            ' and returns before any request is sent. If neither option is set, the items already
            ' ticked are used as they are, and ticking none leads to the empty-sheet path further
            ' down.
            If Rb_SL_All_MW_CashBank.Checked = True Then
                Dim ChkLedLoop As Integer
                For ChkLedLoop = 0 To Chk_Grpledger_MW_CashBank.Items.Count - 1
                    Chk_Grpledger_MW_CashBank.SetItemChecked(ChkLedLoop, True)
                Next

            ElseIf Rb_SL_Specific_MW_CashBank.Checked = True Then
                If Chk_Grpledger_MW_CashBank.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one ledger to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

            End If

        Catch ex As Exception



        End Try

        ' Everything from the requests to the formatting of the first sheet runs in this one Try.
        ' Its catch does not return, so the duplicate query and the column removal further down
        ' still run after a failure here.
        Try

            GlobalVariable1.StartProgressBar1()
            Dim RequestResponse As String = Nothing
            Dim Grpledger As Object

            GlobalVariable1.RequestXML = Nothing
            ' The grid is cleared once here, not once per ledger. Rows from every selected ledger
            ' therefore pile up in DGV_CashAndBank, and the ODBC lookup, the amount cleanup and
            ' the export all work on the whole set.
            DGV_CashAndBank.Rows.Clear()
            ' Each ticked item's display text becomes Ledger and gets its own request, response
            ' and parse. Ledger is not declared in this method, so after the run it still holds
            ' the last name in the form it was sent, escaped or not.
            For Each Grpledger In Chk_Grpledger_MW_CashBank.CheckedItems

                Ledger = Grpledger.ToString

                ' Only names containing "&" are escaped, so "A & B" is sent as "A &amp; B" inside
                ' CHILDOF, which keeps the request well-formed XML. Quotes and apostrophes are
                ' stripped only in this branch; a name with a quote but no "&" is sent unchanged.
                If Ledger.Contains("&") Then
                    Try
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("'", "")
                        Ledger = Ledger.Replace("""", "")
                    Catch

                    End Try
                Else
                    Ledger = Ledger
                End If
                Try

                    ' The request asks for the collection of vouchers under the current ledger
                    ' between GlobalVariable1.StartingYear and EndingYear, fetching ledger
                    ' entries, party name and narration. The two dates and the ledger name are
                    ' wrapped in literal double quotes inside their elements. The text is assigned
                    ' to GlobalVariable1.RequestXML immediately before the argument-less
                    ' Response_TallyRequest call below.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" & _
                                        "<HEADER>" & _
                                            "<VERSION>1</VERSION>" & _
                                            "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                                            "<TYPE>Collection</TYPE>" & _
                                            "<ID>Vouchers of Party</ID>" & _
                                        "</HEADER>" & _
                                        "<BODY>" & _
                                            "<DESC>" & _
                                                "<STATICVARIABLES>" & _
                                                    "<SVFROMDATE TYPE=""Date"">""" & GlobalVariable1.StartingYear & """</SVFROMDATE>" & _
                                                    "<SVTODATE TYPE=""Date"">""" & GlobalVariable1.EndingYear & """</SVTODATE>" & _
                                                    "<EXPLODEFLAG>Yes</EXPLODEFLAG>" & _
                                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                                "</STATICVARIABLES>" & _
                                                "<TDL>" & _
                                                    "<TDLMESSAGE>" & _
                                                        "<COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No"">" & _
                                                            "<TYPE>VOUCHERS:LEDGER</TYPE>" & _
                                                            "<CHILDOF>""" & Ledger & """</CHILDOF>" & _
                                                            "<FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH>" & _
                                                        "</COLLECTION>" & _
                                                    "</TDLMESSAGE>" & _
                                                "</TDL>" & _
                                            "</DESC>" & _
                                        "</BODY>" & _
                                    "</ENVELOPE>"

                    RequestResponse = Nothing
                    RequestResponse = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Every "?" is removed from the raw response before parsing. The Try only
                        ' absorbs the exception that Replace throws when the response is Nothing,
                        ' which leaves it Nothing for the empty check further down.
                        RequestResponse = RequestResponse.Replace("?", "")
                    Catch
                    End Try

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch
                    End Try
                Catch ex As Exception
                    ' An exception while building or sending the request ends the whole method
                    ' here, after the progress bar is stopped. Ledgers not yet requested are
                    ' skipped, and the rows gathered so far are neither cleaned nor exported.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch
                End Try

                GlobalVariable1.STartProgressBar()

                ' In Visual Basic, a String compared with Nothing is also equal to "", so an empty
                ' response counts as well. One empty response stops the entire run. Later ledgers
                ' are not requested, and no sheet is created for the rows already collected.
                If RequestResponse = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim sp As String = RequestResponse
                    ' Encoded CR/LF and &quot; entities are removed with no replacement. A
                    ' narration "line1&#13;&#10;line2" becomes "line1line2", and quotes vanish
                    ' from names and narrations.
                    Dim myRegex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim resultString As String = myRegex.Replace(sp, "")
                    RequestResponse = resultString
                Catch

                End Try

                Try
                    ' XML 1.0 does not allow the control character ChrW(5), so each occurrence is
                    ' turned into a space before the text reaches XmlDocument.
                    RequestResponse = RequestResponse.Replace(ChrW(5), " ")
                Catch

                End Try

                Try

                    ' A fresh document is built for each ledger, so nothing from the previous
                    ' response can be matched by the node selection below.
                    Dim xmlDoc As New XmlDocument()

                    Try
                        ' If parsing the string fails, the text is handed to GetNewXMLFile, and
                        ' the document is then loaded from test_Db.XML under pfFolderPath. That
                        ' file is deleted near the end of the export. If the second load also
                        ' fails, the outer catch skips every voucher of this ledger, but the ODBC
                        ' lookup and the cleanup for the grid still run.
                        xmlDoc.Load(New StringReader(RequestResponse))
                    Catch ex As Exception
                        GetNewXMLFile(RequestResponse)
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try


                    ' Because the path is absolute, only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. A response shaped any other way
                    ' yields an empty list and adds no rows.
                    Dim selectNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each selectNode As XmlNode In selectNodes

                        ' These values are reset for every voucher, so nothing carries over from
                        ' the previous one. NARRATION_MW and DATE_Value start as Nothing, so a
                        ' missing narration or an empty date leaves its cell empty.
                        Dim DATE_MW As String = ""
                        Dim VOUCHERTYPENAME_MW As String = ""
                        Dim VOUCHERNUMBER_MW As String = ""
                        Dim PARTYNAME_MW As String = ""
                        Dim NARRATION_MW As String = Nothing
                        Dim DATE_Value As String = Nothing
                        Dim CisOptinal As String = "NO"

                        ' The four reads share one Try, so a missing element stops the reads that
                        ' follow it. For example, with no VOUCHERTYPENAME, the number and the
                        ' optional flag also stay empty. A voucher whose ISOPTIONAL is "Yes" in
                        ' any letter case gets "(Optional)" before its number, so "12" becomes
                        ' "(Optional)12".
                        Try
                            DATE_MW = selectNode.SelectSingleNode("DATE").InnerText
                            VOUCHERTYPENAME_MW = selectNode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                            VOUCHERNUMBER_MW = selectNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                            CisOptinal = selectNode.SelectSingleNode("ISOPTIONAL").InnerText
                            If LCase(CisOptinal) = LCase("Yes") Then
                                VOUCHERNUMBER_MW = "(Optional)" & VOUCHERNUMBER_MW
                            End If

                        Catch
                        End Try
                        ' Party name and narration each have their own Try, so either one may be
                        ' missing without affecting the other. A missing value keeps its starting
                        ' "" or Nothing.
                        Try
                            PARTYNAME_MW = selectNode.SelectSingleNode("PARTYNAME").InnerText
                        Catch

                        End Try

                        Try
                            NARRATION_MW = selectNode.SelectSingleNode("NARRATION").InnerText
                        Catch

                        End Try

                        Try
                            ' An empty DATE_MW skips this branch. The CDate result is discarded and
                            ' overwritten on the next line; it acts only as a check, and the catch
                            ' builds the same text. The date is read as yyyymmdd: "20230415"
                            ' becomes "15 " & getMonthName("04") & " 2023". A date shorter than
                            ' eight characters makes the
                            ' Substring in the catch throw. The catch around the voucher loop then
                            ' drops this voucher and every later voucher of the current ledger.
                            If DATE_MW IsNot Nothing AndAlso DATE_MW <> "" Then
                                DATE_Value = CDate(DATE_MW.Substring(6, 2) + "/" + DATE_MW.Substring(4, 2) + "/" + DATE_MW.Substring(0, 4))
                                DATE_Value = DATE_MW.Substring(6, 2) & " " & getMonthName(DATE_MW.Substring(4, 2)) & " " & DATE_MW.Substring(0, 4)
                            End If
                        Catch
                            DATE_Value = DATE_MW.Substring(6, 2) & " " & getMonthName(DATE_MW.Substring(4, 2)) & " " & DATE_MW.Substring(0, 4)
                        End Try

                        ' The voucher type decides the layout. A type of "payroll" in any letter
                        ' case takes the pay-head branch, which merges amounts per pay head and
                        ' adds a balancing row. Every other type gets one row per ledger entry.
                        If LCase(VOUCHERTYPENAME_MW) = LCase("payroll") Then

                            ' RowCount is read before this voucher adds anything, so rows from
                            ' rowIndex onward belong to this voucher alone. The pay-head merge,
                            ' the Salary Payable check and the balancing sums below only scan from
                            ' this index, so rows of earlier vouchers or ledgers are never matched
                            ' or summed.
                            Dim rowIndex As Integer = DGV_CashAndBank.RowCount

                            Try
                                Try
                                    ' ColumnCount is set to 10 before each Rows.Add in this
                                    ' method, which gives the new row cells 0 to 9 for the indexes
                                    ' written right after. A failure here is ignored, and the Add
                                    ' still runs.
                                    DGV_CashAndBank.Refresh()
                                    DGV_CashAndBank.ColumnCount = 10
                                Catch

                                End Try

                                ' The first row of a payroll voucher carries date, type, number,
                                ' party and narration. Extra rows for the first employee's pay
                                ' heads repeat the party but leave out the narration. Rows for pay
                                ' heads first seen at a later employee, and the Salary Payable
                                ' row, leave out both.
                                DGV_CashAndBank.Rows.Add()
                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(0).Value = DATE_Value
                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME_MW
                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VOUCHERNUMBER_MW
                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PARTYNAME_MW
                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(7).Value = NARRATION_MW

                                ' Each EMPLOYEEENTRIES.LIST under CATEGORYENTRY.LIST holds one
                                ' employee, and j counts them. The first employee's pay heads are
                                ' written as they come, one row each, even if a name repeats. Each
                                ' later employee's pay heads are added onto an existing row of the
                                ' same name where one exists.
                                Dim selectNodes_PayHead_ As XmlNodeList = selectNode.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")

                                Dim j As Integer = 0

                                For Each selectNode_payhead_ As XmlNode In selectNodes_PayHead_

                                    If j = 0 Then

                                        Dim selectNodes_PayHead As XmlNodeList = selectNode_payhead_.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim I As Integer = 0
                                        Dim PayHeadName As String = ""
                                        Dim Amount As String = ""

                                        For Each selectNode_PayHead As XmlNode In selectNodes_PayHead

                                            ' The first pay head of the first employee fills the
                                            ' row already added above. Each further pay head of
                                            ' that employee adds a row of its own.
                                            If I = 0 Then
                                                Try

                                                    PayHeadName = selectNode_PayHead.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Amount = selectNode_PayHead.SelectSingleNode("AMOUNT").InnerText

                                                Catch
                                                End Try
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = PayHeadName
                                                ' An amount containing "-" goes to the debit column
                                                ' 4, and any other amount goes to the credit column
                                                ' 5. With "=", only the second piece of Split on "="
                                                ' is kept: "X = -₹ 500.00" gives " -₹ 500.00", and
                                                ' removing "-₹ " leaves " 500.00". Without "=",
                                                ' every "-" is removed, so "-500.00" becomes
                                                ' "500.00". The cleanup after the voucher loop
                                                ' strips any remaining non-digit characters.
                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then


                                                        Dim Split_Amt As String() = Amount.Split(New Char() {"="c})

                                                        Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")

                                                    End If

                                                Else
                                                    ' On the credit side, the piece after "=" loses " ₹
                                                    ' " together with its leading space, so " ₹ 500.00"
                                                    ' becomes "500.00". An amount without "=" is stored
                                                    ' exactly as read.
                                                    If Amount.Contains("=") Then


                                                        Dim Split_Amt As String() = Amount.Split(New Char() {"="c})

                                                        Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")

                                                    Else

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amount

                                                    End If

                                                End If

                                            Else

                                                Try
                                                    DGV_CashAndBank.Refresh()
                                                    DGV_CashAndBank.ColumnCount = 10
                                                Catch

                                                End Try
                                                DGV_CashAndBank.Rows.Add()
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(0).Value = DATE_Value
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME_MW
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VOUCHERNUMBER_MW
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PARTYNAME_MW

                                                ' PayHeadName and Amount are declared once per
                                                ' employee. If PAYHEADNAME or AMOUNT is missing
                                                ' here, the new row keeps the previous pay head's
                                                ' name and amount text.
                                                Try
                                                    PayHeadName = selectNode_PayHead.SelectSingleNode("PAYHEADNAME").InnerText
                                                    Amount = selectNode_PayHead.SelectSingleNode("AMOUNT").InnerText

                                                Catch
                                                End Try
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = PayHeadName

                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then


                                                        Dim Split_Amt As String() = Amount.Split(New Char() {"="c})

                                                        Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")

                                                    End If
                                                Else
                                                    If Amount.Contains("=") Then


                                                        Dim Split_Amt As String() = Amount.Split(New Char() {"="c})

                                                        Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")
                                                    Else

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amount

                                                    End If

                                                End If

                                            End If

                                            I = I + 1
                                        Next

                                    Else

                                        ' For the second and later employees, each pay head is
                                        ' compared by name with column 1 of this voucher's rows
                                        ' from rowIndex on. The first match has the amount added
                                        ' to it; otherwise, a new row is added. For example, Basic
                                        ' of 20000 for one employee and 15000 for the next ends as
                                        ' one Basic row of 35000.
                                        Dim selectNodes_PayHead As XmlNodeList = selectNode_payhead_.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim I As Integer = 0
                                        Dim PayHeadName As String = ""
                                        Dim Amount As String = ""

                                        For Each selectNode_PayHead As XmlNode In selectNodes_PayHead

                                            ' As in the first-employee loop, a missing PAYHEADNAME
                                            ' or AMOUNT leaves the previous pay head's values in
                                            ' PayHeadName and Amount. That entry is then merged or
                                            ' added under the earlier name.
                                            Try

                                                PayHeadName = selectNode_PayHead.SelectSingleNode("PAYHEADNAME").InnerText
                                                Amount = selectNode_PayHead.SelectSingleNode("AMOUNT").InnerText

                                            Catch
                                            End Try
                                            Dim bHeadExists As Boolean = False
                                            Dim nRowIndex As Integer = 0

                                            For r As Integer = rowIndex To DGV_CashAndBank.RowCount - 1
                                                If DGV_CashAndBank.Rows(r).Cells(1).Value = PayHeadName Then
                                                    bHeadExists = True
                                                    nRowIndex = r
                                                    Exit For
                                                End If
                                                bHeadExists = False
                                            Next

                                            If bHeadExists Then

                                                If Amount.Contains("-") Then

                                                    If Amount.Contains("=") Then


                                                        Dim Split_Amt As String() = Amount.Split(New Char() {"="c})

                                                        Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                        ' Sums here go through CDec and keep their decimals:
                                                        ' an existing 1200.50 plus 300.25 is stored as
                                                        ' 1500.75, and an empty cell counts as 0. If either
                                                        ' side cannot be converted, the catch of the payroll
                                                        ' block ends work on this voucher, and its Salary
                                                        ' Payable row is not added.
                                                        DGV_CashAndBank.Rows.Item(nRowIndex).Cells(4).Value = CDec(DGV_CashAndBank.Rows.Item(nRowIndex).Cells(4).Value) + CDec(str1.Replace("-₹ ", ""))
                                                    Else
                                                        DGV_CashAndBank.Rows.Item(nRowIndex).Cells(4).Value = CDec(DGV_CashAndBank.Rows.Item(nRowIndex).Cells(4).Value) + CDec(Amount.Replace("-", ""))
                                                    End If

                                                Else
                                                    If Amount.Contains("=") Then


                                                        Dim Split_Amt As String() = Amount.Split(New Char() {"="c})

                                                        Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                        DGV_CashAndBank.Rows.Item(nRowIndex).Cells(5).Value = CDec(DGV_CashAndBank.Rows.Item(nRowIndex).Cells(5).Value) + CDec(str1.Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_CashAndBank.Rows.Item(nRowIndex).Cells(5).Value = CDec(DGV_CashAndBank.Rows.Item(nRowIndex).Cells(5).Value) + CDec(Amount)

                                                    End If

                                                End If

                                            Else
                                                Try
                                                    DGV_CashAndBank.Refresh()
                                                    DGV_CashAndBank.ColumnCount = 10
                                                Catch

                                                End Try
                                                DGV_CashAndBank.Rows.Add()
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(0).Value = DATE_Value
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME_MW
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VOUCHERNUMBER_MW
                                                ' A pay head first seen at a later employee gets a
                                                ' row with date, type, number, name and amount only.
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = PayHeadName

                                                If Amount.Contains("-") Then
                                                    If Amount.Contains("=") Then


                                                        Dim Split_Amt As String() = Amount.Split(New Char() {"="c})

                                                        Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amount.Replace("-", "")

                                                    End If

                                                Else
                                                    If Amount.Contains("=") Then


                                                        Dim Split_Amt As String() = Amount.Split(New Char() {"="c})

                                                        Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")
                                                    Else

                                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amount

                                                    End If

                                                End If


                                            End If


                                        Next

                                    End If

                                    j += 1
                                Next


                                ' A balancing row is added only when none of this voucher's rows
                                ' is already named "Salary Payable" in any letter case. A voucher
                                ' that already carries that head keeps its own figures.
                                Dim WBankExists As Boolean = False

                                For r As Integer = rowIndex To DGV_CashAndBank.RowCount - 1
                                    If LCase(DGV_CashAndBank.Rows(r).Cells(1).Value) = LCase("Salary Payable") Then
                                        WBankExists = True
                                        Exit For
                                    End If
                                Next


                                If WBankExists = False Then

                                    Try
                                        DGV_CashAndBank.Refresh()
                                        DGV_CashAndBank.ColumnCount = 10
                                    Catch

                                    End Try


                                    DGV_CashAndBank.Rows.Add()
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(0).Value = DATE_Value
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME_MW
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VOUCHERNUMBER_MW

                                    ' The sums cover every row of this voucher from rowIndex on,
                                    ' including the balancing row just added, whose empty amount
                                    ' cells count as 0. If CDec cannot convert a cell, the catch
                                    ' below ends work on this voucher. The row just added then
                                    ' stays without a name or amount.
                                    Dim sum_Bank As Decimal = 0
                                    Dim sum_party As Decimal = 0

                                    For ICount As Integer = rowIndex To DGV_CashAndBank.RowCount - 1
                                        sum_Bank = sum_Bank + CDec(DGV_CashAndBank.Rows(ICount).Cells(4).Value)
                                        sum_party = sum_party + CDec(DGV_CashAndBank.Rows(ICount).Cells(5).Value)
                                    Next

                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' The balancing row is credited with this voucher's total
                                    ' debits minus total credits, so debits of 50000 and credits
                                    ' of 8000 give 42000. A negative difference is debited as a
                                    ' positive amount instead, so -3000 ends up as a debit of 3000.
                                    If sum_Bank - sum_party < 0 Then
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = sum_party - sum_Bank
                                    Else
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = sum_Bank - sum_party
                                    End If

                                    ' A balanced voucher, with a difference of 0, first has 0
                                    ' written to its credit column by the Else above and then
                                    ' loses the row again. Only unbalanced vouchers keep a Salary
                                    ' Payable line.
                                    If sum_Bank - sum_party = 0 Then
                                        DGV_CashAndBank.Rows.RemoveAt(DGV_CashAndBank.RowCount - 1)
                                    End If
                                End If

                            Catch

                            End Try


                        Else


                            ' Every other voucher starts with one row holding date, type, number,
                            ' party and narration. The first entry found fills that row's
                            ' Particulars and amount. Each further entry adds a row with the party
                            ' but no narration.
                            Try
                                DGV_CashAndBank.Refresh()
                                DGV_CashAndBank.ColumnCount = 10
                            Catch

                            End Try

                            DGV_CashAndBank.Rows.Add()
                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(0).Value = DATE_Value
                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME_MW
                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VOUCHERNUMBER_MW
                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PARTYNAME_MW
                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(7).Value = NARRATION_MW

                            Dim selectNodes_LedgerEntries As XmlNodeList = selectNode.SelectNodes("LEDGERENTRIES.LIST")
                            Dim I As Integer = 0
                            For Each selectNode_LedgerEntries As XmlNode In selectNodes_LedgerEntries
                                If I = 0 Then

                                    Dim l_Name As String = ""
                                    Dim l_amount As String = ""

                                    ' When LEDGERNAME is missing, both values stay "", and the row
                                    ' gets an empty name and a credit of "", because "" contains
                                    ' neither "-" nor "=". When only AMOUNT is missing, the name
                                    ' is kept and the credit is "".
                                    Try
                                        l_Name = selectNode_LedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                        l_amount = selectNode_LedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                    Catch

                                    End Try
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = l_Name
                                    If l_amount.Contains("-") Then

                                        If l_amount.Contains("=") Then


                                            Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                            Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = l_amount.Replace("-", "")
                                        End If
                                    Else
                                        If l_amount.Contains("=") Then


                                            Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                            Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = l_amount
                                        End If

                                    End If
                                Else
                                    Try
                                        DGV_CashAndBank.Refresh()
                                        DGV_CashAndBank.ColumnCount = 10
                                    Catch

                                    End Try


                                    DGV_CashAndBank.Rows.Add()
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(0).Value = DATE_Value
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME_MW
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VOUCHERNUMBER_MW
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PARTYNAME_MW

                                    Dim l_Name As String = ""
                                    Dim l_amount As String = ""

                                    Try
                                        l_Name = selectNode_LedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                        l_amount = selectNode_LedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                    Catch

                                    End Try
                                    DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = l_Name
                                    If l_amount.Contains("-") Then

                                        If l_amount.Contains("=") Then


                                            Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                            Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = l_amount.Replace("-", "")
                                        End If
                                    Else
                                        If l_amount.Contains("=") Then


                                            Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                            Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = l_amount

                                        End If

                                    End If
                                End If
                                I += 1
                            Next

                            Try
                                ' The ALLLEDGERENTRIES.LIST loop and the inventory loop below each
                                ' have their own Try. An error inside one drops only the rest of
                                ' that list, and rows already added stay in the grid.
                                Dim selectNodes_AllLedgerEntries As XmlNodeList = selectNode.SelectNodes("ALLLEDGERENTRIES.LIST")


                                For Each selectNode_AllLedgerEntries As XmlNode In selectNodes_AllLedgerEntries
                                    If I = 0 Then


                                        Dim l_Name As String = ""
                                        Dim l_amount As String = ""

                                        Try
                                            l_Name = selectNode_AllLedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                            l_amount = selectNode_AllLedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                        Catch

                                        End Try
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = l_Name
                                        If l_amount.Contains("-") Then

                                            If l_amount.Contains("=") Then


                                                Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                                Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = l_amount.Replace("-", "")
                                            End If
                                        Else
                                            If l_amount.Contains("=") Then


                                                Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                                Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = l_amount

                                            End If

                                        End If

                                    Else


                                        Try
                                            DGV_CashAndBank.Refresh()
                                            DGV_CashAndBank.ColumnCount = 10
                                        Catch

                                        End Try

                                        DGV_CashAndBank.Rows.Add()
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(0).Value = DATE_Value
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME_MW
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VOUCHERNUMBER_MW
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PARTYNAME_MW


                                        Dim l_Name As String = ""
                                        Dim l_amount As String = ""

                                        Try
                                            l_Name = selectNode_AllLedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                            l_amount = selectNode_AllLedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                        Catch

                                        End Try
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = l_Name
                                        If l_amount.Contains("-") Then

                                            If l_amount.Contains("=") Then


                                                Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                                Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = l_amount.Replace("-", "")
                                            End If
                                        Else
                                            If l_amount.Contains("=") Then


                                                Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                                Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = l_amount

                                            End If

                                        End If


                                    End If

                                    I += 1
                                Next
                            Catch

                            End Try
                            Try
                                ' The path goes to the accounting allocations nested under each
                                ' inventory entry. Stock lines therefore add no rows themselves;
                                ' only their ledger allocations do, with the same debit and credit
                                ' rules as above.
                                Dim selectNodes_INVLedgerEntries As XmlNodeList = selectNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")

                                For Each selectNode_INVLedgerEntries As XmlNode In selectNodes_INVLedgerEntries
                                    If I = 0 Then


                                        Dim l_Name As String = ""
                                        Dim l_amount As String = ""

                                        Try
                                            l_Name = selectNode_INVLedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                            l_amount = selectNode_INVLedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                        Catch

                                        End Try

                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = l_Name
                                        If l_amount.Contains("-") Then

                                            If l_amount.Contains("=") Then


                                                Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                                Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = l_amount.Replace("-", "")
                                            End If
                                        Else
                                            If l_amount.Contains("=") Then


                                                Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                                Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = l_amount

                                            End If

                                        End If


                                    Else

                                        Try
                                            DGV_CashAndBank.Refresh()
                                            DGV_CashAndBank.ColumnCount = 10
                                        Catch

                                        End Try

                                        DGV_CashAndBank.Rows.Add()
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(0).Value = DATE_Value
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(2).Value = VOUCHERTYPENAME_MW
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(3).Value = VOUCHERNUMBER_MW
                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(6).Value = PARTYNAME_MW

                                        Dim l_Name As String = ""
                                        Dim l_amount As String = ""

                                        Try
                                            l_Name = selectNode_INVLedgerEntries.SelectSingleNode("LEDGERNAME").InnerText
                                            l_amount = selectNode_INVLedgerEntries.SelectSingleNode("AMOUNT").InnerText
                                        Catch

                                        End Try

                                        DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(1).Value = l_Name
                                        If l_amount.Contains("-") Then

                                            If l_amount.Contains("=") Then


                                                Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                                Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = str1.Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(4).Value = l_amount.Replace("-", "")
                                            End If
                                        Else
                                            If l_amount.Contains("=") Then


                                                Dim Split_Amt As String() = l_amount.Split(New Char() {"="c})

                                                Dim str1 As String = Split_Amt(1) 'TO HAVE ONLY CALCULATED VALUES WITH DECIMALS

                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = str1.Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows.Item(DGV_CashAndBank.RowCount - 1).Cells(5).Value = l_amount

                                            End If

                                        End If

                                    End If

                                    I += 1
                                Next
                            Catch

                            End Try
                        End If



                    Next

                Catch

                End Try


                Try
                    ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit process
                    ' and 8 in a 64-bit one. If neither matches, con_1 stays the empty connection
                    ' created here, and Open throws. The catch at the end of this block absorbs
                    ' that, and the lookup is skipped.
                    Dim con_1 As OdbcConnection = New OdbcConnection
                    Dim dt_1 As DataTable = New DataTable
                    Try
                        If IntPtr.Size = 4 Then
                            con_1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            con_1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception

                    End Try

                    Dim query_str As String = ""
                    ' ListofAllLedgers returns one row per ledger with name, parent and primary
                    ' group, read by position below as 0, 1 and 2. The query and the matching run
                    ' again for every selected ledger.
                    query_str = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
                    con_1.Open()
                    Dim da_1 As OdbcDataAdapter = New OdbcDataAdapter(query_str, con_1)
                    da_1.Fill(dt_1)
                    con_1.Close()

                    ' Every grid row, including rows from earlier ledgers, is compared with every
                    ' ledger by name, ignoring case. A match writes the parent into column 8 and
                    ' the primary group into column 9. If a name appears twice in the result, the
                    ' later row's values stay. The Salary Payable row gets values only if a ledger
                    ' of that name exists.
                    For Each dr_1 As DataRow In dt_1.Rows
                        For c As Integer = 0 To DGV_CashAndBank.RowCount - 1
                            If LCase(dr_1(0)) = LCase(DGV_CashAndBank.Rows.Item(c).Cells(1).Value) Then
                                DGV_CashAndBank.Rows.Item(c).Cells(8).Value = dr_1(1)
                                DGV_CashAndBank.Rows.Item(c).Cells(9).Value = dr_1(2)
                            End If
                        Next

                    Next

                Catch ex As Exception
                End Try

                Try

                    ' Column 4 first loses every "-". Then both amount columns keep only digits
                    ' and ".", so " 1,250.50" becomes "1250.50" and "500.00 Dr" becomes "500.00".
                    ' This pass runs after each ledger over all rows, so rows cleaned earlier are
                    ' cleaned again without change. A cell holding Nothing is skipped, and ""
                    ' stays "".
                    For j As Integer = 0 To DGV_CashAndBank.Rows.Count - 1
                        If DGV_CashAndBank.Rows.Item(j).Cells(4).Value IsNot Nothing Then

                            DGV_CashAndBank.Rows.Item(j).Cells(4).Value = DGV_CashAndBank.Rows.Item(j).Cells(4).Value.ToString().Replace("-", "")

                            Dim GrossAmount As String = DGV_CashAndBank.Rows.Item(j).Cells(4).Value
                            If GrossAmount <> Nothing Then
                                For Each c In GrossAmount
                                    Select Case c
                                        Case ".", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                        Case Else
                                            GrossAmount = GrossAmount.Replace(c, String.Empty)
                                    End Select
                                Next

                            End If
                            DGV_CashAndBank.Rows.Item(j).Cells(4).Value = GrossAmount
                        End If


                        If DGV_CashAndBank.Rows.Item(j).Cells(5).Value IsNot Nothing Then

                            Dim creditAmount As String = DGV_CashAndBank.Rows.Item(j).Cells(5).Value
                            If creditAmount <> Nothing Then
                                For Each c In creditAmount
                                    Select Case c
                                        Case ".", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                                        Case Else
                                            creditAmount = creditAmount.Replace(c, String.Empty)
                                    End Select
                                Next

                            End If
                            DGV_CashAndBank.Rows.Item(j).Cells(5).Value = creditAmount
                        End If

                    Next

                Catch

                End Try

                DGV_CashAndBank.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_CashAndBank.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Next

            ' With no rows at all, a new sheet is still added after the active sheet and named,
            ' and ShtReadyToAddStatus becomes "No". The method then returns before writing data,
            ' so the duplicate query and the column removal do not run.
            If DGV_CashAndBank.RowCount = 0 Then
                ShtReadyToAddStatus = "No"
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sheetName As String = GlobalVariable1.Monthly_ShtName
                Try
                    ' The name comes from GlobalVariable1.ListOfSheetNames for Monthly_ShtName. If
                    ' that call or the rename throws, the current second is appended to the
                    ' existing SheetFileName, so "Cash" at second 7 becomes "Cash7".
                    SheetFileName = GlobalVariable1.ListOfSheetNames(sheetName)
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
            End If

            ' The first argument of Add is left out, so the second one places the new sheet after
            ' the active sheet. The new sheet becomes active, and every ActiveSheet call below
            ' writes to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetname1 As String = GlobalVariable1.Monthly_ShtName
            Try
                ' The name actually applied is read back into SheetFileName and Org_ShtName.
                ' Org_ShtName is later the table name in the duplicate query and the name given to
                ' the final sheet.
                SheetFileName = GlobalVariable1.ListOfSheetNames(sheetname1)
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
            Catch
            End Try

            ' Row 1 receives the grid's column header texts, one per column. The query further
            ' down refers to these headers as [pf].[Date], [pf].[Particulars] and so on.
            For i = 0 To DGV_CashAndBank.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_CashAndBank.Columns(i).HeaderText.ToString
            Next

            ' Passing Missing.Value as the second argument of Range leaves it unspecified, so
            ' .Range("A1", oRange) is just cell A1, and EntireRow makes the whole header row bold.
            Dim oWorkSheet = Globals.ThisAddIn.Application.ActiveSheet()
            Dim oRange As Object
            oRange = Missing.Value
            With oWorkSheet
                .Range("A1", oRange).EntireRow.Font.Bold = True
                ' The grid is copied without headers as tab-separated Unicode text through the
                ' clipboard and pasted from A2, just below the headers. The target runs to row
                ' RowCount + 1, so 250 grid rows fill rows 2 to 251. Whatever was on the user's
                ' clipboard is replaced and then cleared.
                DGV_CashAndBank.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_CashAndBank.SelectAll()
                Dim s As String = TryCast(DGV_CashAndBank.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                .Range("A2:" + GlobalVariable1.ConvertToLetter(DGV_CashAndBank.ColumnCount) + CStr(DGV_CashAndBank.RowCount + 1), oRange).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(oWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the header row above it.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' The columns were autofitted just above. Any used column now wider than 80 is capped
            ' at 80 and switched to wrapped text, so a long narration makes its row taller rather
            ' than its column wider.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            ' Column A, column D (Cells(1, 4)) and column E (Cells(1, 5)) are right-aligned, which
            ' overrides the left alignment given to the used range above.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch

            End Try

            GlobalVariable1.FreezeHeaderRow()

            Try


                ' After the paste, E and F hold Debit and Credit, so the Comma style gives both
                ' amount columns number formatting.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try

                ' This removes the file that GetNewXMLFile wrote when parsing fell back to disk. A
                ' failed delete is ignored.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


            Try

                ' At this point RequestResponse holds the cleaned response of the last ledger
                ' processed. If it is empty, the form closes and screen updating is turned back on
                ' before returning.
                If RequestResponse = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch

            End Try

        Catch ex As Exception
            ' Reaching this catch restores screen updating and alerts. Control then falls through
            ' to the duplicate query below, with Org_ShtName as set before the failure.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        Dim NewSheet As String = Nothing

        Try

            ' The export name goes into gFName and the workbook's full path into
            ' GlobalVariable1.s. The query text goes into gREQryStr below. All three are set
            ' before FrmNavigate's methods are called.
            Dim FFName As String = "CashBank_Duplicates"
            GlobalVariable1.gFName = FFName
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            Dim sqry As String = Nothing
            ' The query treats the sheet as a table named Org_ShtName plus "$" and groups by all
            ' ten columns, taking First of each. Rows equal in every column, such as one voucher
            ' fetched under two selected ledgers, come back once. Rows that differ in any column,
            ' even only in Parent, stay separate.
            sqry = "SELECT First([pf].[Date]) as [Date],First([pf].[Particulars]) as [Particulars],First([pf].[VchType]) as [VchType], First([pf].[VchNo]) as [VchNo],First([pf].[Debit]) as [Debit],First([pf].[Credit]) as [Credit],First([pf].[PartyLedgerName]) as [PartyLedgerName], First([pf].[Narration]) as [Narration],First([pf].[Parent]) as [Parent],First([pf].[PrimaryGroup]) as [PrimaryGroup] FROM [" & Org_ShtName & "$] pf  Group By [pf].[Date],[pf].[Particulars],[pf].[VchType],[pf].[VchNo],[pf].[Debit],[pf].[Credit], [pf].[PartyLedgerName],[pf].[Narration],[pf].[Parent],[pf].[PrimaryGroup]"

            GlobalVariable1.gREQryStr = sqry
            Dim mobj As New FrmNavigate
            With mobj

                ' Export happens only when GlobalVariable1.FrmResultsEarlyBinding is set. If the
                ' first table of GlobalVariable1.cDs has no rows, the method shows a message and
                ' returns, and the data sheet stays. After ExportToExcel, whichever sheet is
                ' active is recorded as NewSheet.
                If GlobalVariable1.FrmResultsEarlyBinding Then
                    If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Call .LoadClassify()
                    Call .ExportToExcel()

                    NewSheet = Globals.ThisAddIn.Application.ActiveSheet.Name

                End If

                Try
                    ' The delete runs without a prompt only while DisplayAlerts is still False,
                    ' and the catch of the main block sets it back to True. When NewSheet is
                    ' Nothing, nothing was exported, so the first sheet is kept; NewSheet & "" is
                    ' "", so the Activate throws and the catch ignores it.
                    If NewSheet IsNot Nothing Then Globals.ThisAddIn.Application.Sheets(Org_ShtName).Delete
                    Globals.ThisAddIn.Application.Sheets(NewSheet & "").Activate
                Catch

                End Try


                Try

                    ' If the exported sheet has no "Date" header in A1, a row is inserted above
                    ' the data and the ten header names are written. The header cells are then
                    ' bolded and centred. If the header is already there, only A1 is centred.
                    If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Date" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        With Globals.ThisAddIn.Application.Selection
                            .HorizontalAlignment = Excel.Constants.xlCenter
                            .VerticalAlignment = Excel.Constants.xlCenter
                            .WrapText = False
                            .Orientation = 0
                            .AddIndent = False
                            .IndentLevel = 0
                            .ShrinkToFit = False
                            .ReadingOrder = Excel.Constants.xlContext
                            .MergeCells = False
                        End With
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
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
                        ' Range(Selection, Selection.End(xlToRight)) spans from A1 to the last
                        ' filled cell before the first blank in row 1, so only the written headers
                        ' are formatted.
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                         Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                            .Select()

                            With Globals.ThisAddIn.Application.Selection.Font
                                .Bold = True
                            End With
                            With Globals.ThisAddIn.Application.Selection
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .VerticalAlignment = Excel.Constants.xlBottom
                                .WrapText = False
                                .Orientation = 0
                                .AddIndent = False
                                .IndentLevel = 0
                                .ShrinkToFit = False
                                .ReadingOrder = Excel.Constants.xlContext
                                .MergeCells = False
                            End With


                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    End If
                Catch ex As Exception

                End Try

                Try

                    Dim RowCount As Integer = 0
                    ' UsedRange.Address has the form "$A$1:$J$251". Splitting on ":" and removing
                    ' "$" gives "J251", the bottom-right corner of the sort range, and RowCount
                    ' 251 gives key ranges such as "A2:A251". A one-cell used range has no ":", so
                    ' AdrsArray(1) throws and the rest of this block is skipped.
                    RowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    Dim FilterRange As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    Dim AdrsArray() As String = FilterRange.Split(":")
                    AdrsArray(1) = AdrsArray(1).Replace("$", "")
                    Globals.ThisAddIn.Application.Range("A1" & ":" & AdrsArray(1)).Select()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheet & "").Sort.SortFields.Clear()
                    ' The sort keys are Date (A), VchType (C) and VchNo (D), in that priority, all
                    ' ascending on cell values. Header = xlYes keeps row 1 in place. NewSheet & ""
                    ' turns Nothing into "", so without an exported sheet the Worksheets lookup
                    ' throws and the catch skips the rest of the block.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheet & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A" & RowCount & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheet & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("C2:C" & RowCount & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheet & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D" & RowCount & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)


                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(NewSheet & "").Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1" & ":" & AdrsArray(1)))
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With


                    Globals.ThisAddIn.Application.Range("H1").Select()
                    ' Narration in column H gets a fixed width of 80 with wrapping, the same cap
                    ' the first sheet received.
                    Globals.ThisAddIn.Application.Columns("H:H").ColumnWidth = 80.0
                    Globals.ThisAddIn.Application.Columns("H:H").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .WrapText = True
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With

                    Globals.ThisAddIn.Application.Range("A2").Select()


                    Globals.ThisAddIn.Application.Columns("E:F").Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Globals.ThisAddIn.Application.Range("A2").Select()


                    ' This line is reached only when NewSheet names a sheet, which is also the
                    ' case in which the original sheet was deleted. Org_ShtName is therefore free,
                    ' and the result sheet takes over the first sheet's name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Org_ShtName
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.Range("A2").Select()

                .DataGridView1.DoubleBuffered(True)

            End With

        Catch ex As Exception
        End Try


        Try

            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Columns 15 down to 1 are checked from right to left, so a deletion only shifts
            ' columns already examined and none is skipped. Each unticked option removes the
            ' column whose header is exactly PrimaryGroup, Parent, Narration or PartyLedgerName.
            ' The four tests run in turn on the same index, so after a deletion the next test
            ' looks at the column that moved into that position.
            Dim Column As Integer = 15
            Do

                If Chk_Trans_PriGrp_MW_CashBank.Checked = False Then


                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Column).Value = "PrimaryGroup" Then


                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Column).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                End If

                If Chk_Trans_Parent_MW_CashBank.Checked = False Then


                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Column).Value = "Parent" Then


                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Column).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                End If

                If Chk_ShowNarrations_MW_CashBank.Checked = False Then


                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Column).Value = "Narration" Then


                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Column).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                End If

                If Chk_PartyLedName_MW_CashBank.Checked = False Then


                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Column).Value = "PartyLedgerName" Then


                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Column).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                End If

                Column = Column - 1
            Loop While Column >= 1


        Catch ex As Exception
        End Try
        Call Del_EmpCol()

        GlobalVariable1.EndProgressBar()

    End Sub

End Class
