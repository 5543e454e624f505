' Builds a worksheet of cash and bank voucher lines for the ledgers ticked in
' Chk_Grpledger_MW1_Bank, then cuts it down to distinct rows with a grouping query. For each
' ledger, an XML export request is sent and the reply is cleaned and parsed. Every voucher becomes
' one or more rows in DGV_CashAndBank, and an ODBC query adds each ledger's parent and primary
' group. Once all ledgers are read, the grid is pasted into a new sheet and queried through
' FrmNavigate into an output sheet. The pasted sheet is then deleted, its name is reused, and
' columns are dropped by the option checkboxes. Each grid row has ten cells in a fixed order that
' the query and header row rely on: Date, Particulars, VchType, VchNo, Debit, Credit,
' PartyLedgerName, Narration, Parent, PrimaryGroup.
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports T_CAAT.ExtensionMethods

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole extraction in one pass: ledger selection, one request and parse per ledger,
    ''' the paste into a new sheet, the grouping query, and the column removal. It returns early
    ''' with nothing built when Specific is chosen with no ledger ticked, when the reply call
    ''' throws, or when any ledger's reply is empty.
    ''' </summary>
    Private Sub BankTransactions_MW()
        ' Alerts and screen updating stay off for the whole run, so the later sheet deletion
        ' raises no prompt. Within this method, both are switched back on only in the outer Catch,
        ' and ScreenUpdating alone on the no-records path.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim K As Integer
        Try
            ' All ticks every ledger so that the loop below reads the full list, while Specific
            ' demands at least one tick. If neither radio button is chosen, whatever is already
            ' ticked is used as it stands.
            If Rb_SL_All_MW1_Bank.Checked = True Then
                For K = 0 To Chk_Grpledger_MW1_Bank.Items.Count - 1
                    Chk_Grpledger_MW1_Bank.SetItemChecked(K, True)
                Next
            ElseIf Rb_SL_Specific_MW1_Bank.Checked = True Then
                If Chk_Grpledger_MW1_Bank.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one ledger to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try

        Try
            GlobalVariable1.StartProgressBar1()

            Dim responseString As String
            responseString = Nothing
            GlobalVariable1.RequestXML = Nothing
            ' The grid is cleared once, before the ledger loop, so rows from every ticked ledger
            ' build up together and end on a single sheet.
            DGV_CashAndBank.Rows.Clear()
            For Each itm In Chk_Grpledger_MW1_Bank.CheckedItems
                Ledger = itm.ToString

                ' A bare ampersand would break the XML envelope, so it becomes &amp;. Apostrophes
                ' and double quotes are removed only from names that contain an ampersand; for
                ' example, A & B's Bank is sent as A &amp; Bs Bank, while names without an
                ' ampersand pass unchanged.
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
                    ' Asks for the vouchers of the ledger in Ledger between
                    ' GlobalVariable1.StartingYear and EndingYear, each date value wrapped in
                    ' double quotes, fetching ledger entries, party name and narration. The
                    ' envelope is left in GlobalVariable1.RequestXML, and the parameterless call
                    ' below returns the text treated as the reply.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">" & """" & GlobalVariable1.StartingYear & "" & """" & "</SVFROMDATE>" &
                             "<SVTODATE TYPE=""Date"">" & """" & GlobalVariable1.EndingYear & "" & """" & "</SVTODATE>" &
                        "<EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>" & """" & Ledger & """" & "</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    responseString = Nothing
                    ' Only an exception from this call reaches the Catch below. It stops the
                    ' progress bar, shows a connection message and ends the whole method, so later
                    ' ledgers are not read and no sheet is made.
                    responseString = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Every question mark is removed from the reply, including any inside
                        ' names or narrations. The Try absorbs a Nothing reply, which the empty
                        ' check further down then handles.
                        responseString = responseString.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                GlobalVariable1.STartProgressBar()


                ' In Visual Basic, comparing a string with Nothing is also true for an empty
                ' string. So an empty or missing reply ends the whole method, not just this
                ' ledger, and no sheet is created.
                If responseString = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                End If
                Try
                    Dim src As String = responseString
                    ' Encoded line breaks and &quot; are removed from the raw text before parsing.
                    ' Narrations therefore load as single lines, and quotes vanish from all
                    ' values.
                    Dim re As New Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                    Dim res As String
                    res = re.Replace(src, "")
                    responseString = res
                Catch ex As Exception

                End Try
                Try
                    ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned
                    ' into a space before Load, which would otherwise reject the text.
                    responseString = responseString.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try
                Try
                    Dim xmlDoc As New XmlDocument()
                    Try
                        ' If the cleaned text still fails to load, it is passed to GetNewXMLFile
                        ' and the document is read from test_Db.XML under pfFolderPath instead;
                        ' that path is deleted after the sheet is built. A failure here as well
                        ' goes to the enclosing Catch, skipping every voucher of this ledger.
                        xmlDoc.Load(New StringReader(responseString))
                    Catch ex As Exception
                        GetNewXMLFile(responseString)
                        xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                    End Try
                    ' Only VOUCHER elements at this absolute path are read; a reply with another
                    ' structure gives an empty list and adds no rows.
                    Dim xmllist As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each xn As XmlNode In xmllist
                        Dim tdate As String = ""
                        Dim tvchType As String = ""
                        Dim tvchNo As String = ""
                        Dim tpName As String = ""
                        Dim tnar As String = Nothing
                        Dim dtt As String = Nothing
                        Dim xmlpart As String = "NO"

                        ' These reads share one Try, so a missing DATE leaves type and number
                        ' empty, and a missing ISOPTIONAL after the number keeps the number
                        ' already read. The Yes test ignores case, and an optional voucher's
                        ' number gets a prefix: 12 becomes (Optional)12.
                        Try
                            tdate = xn.SelectSingleNode("DATE").InnerText

                            tvchType = xn.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            tvchNo = xn.SelectSingleNode("VOUCHERNUMBER").InnerText
                            xmlpart = xn.SelectSingleNode("ISOPTIONAL").InnerText
                            If LCase(xmlpart) = LCase("Yes") Then
                                tvchNo = "(Optional)" & tvchNo
                            End If
                        Catch ex As Exception

                        End Try
                        ' PARTYNAME and NARRATION each have their own Try, so if either is absent,
                        ' only that value stays empty (party) or Nothing (narration).
                        Try
                            tpName = xn.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            tnar = xn.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception

                        End Try

                        ' DATE is read as eight characters in year, month, day order. Characters
                        ' 6-7 give the day, 4-5 the month passed to getMonthName, and 0-3 the
                        ' year, joined with spaces as day, month name, year. The Catch builds the
                        ' same text when CDate rejects the day/month/year form.
                        Try
                            If tdate IsNot Nothing Or tdate <> "" Then
                                dtt = CDate(tdate.Substring(6, 2) & "/" & tdate.Substring(4, 2) & "/" & tdate.Substring(0, 4))
                                dtt = tdate.Substring(6, 2) & " " & getMonthName(tdate.Substring(4, 2)) & " " & tdate.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            dtt = tdate.Substring(6, 2) & " " & getMonthName(tdate.Substring(4, 2)) & " " & tdate.Substring(0, 4)
                        End Try

                        ' Vouchers whose type is payroll, in any letter case, are read from
                        ' employee pay-head allocations; every other type is read from ledger
                        ' entry lists.
                        If LCase(tvchType) = LCase("payroll") Then
                            ' Rw_Count is the index the voucher's first row is about to receive.
                            ' The ranges from Rw_Count to the last row therefore cover only this
                            ' voucher's rows in the searches and totals below.
                            Dim Rw_Count As Integer = DGV_CashAndBank.RowCount
                            ' Any exception inside this Try, such as CDec meeting text it cannot
                            ' convert, silently ends the rest of this voucher's payroll rows; rows
                            ' already added stay in the grid.
                            Try
                                Try
                                    DGV_CashAndBank.Refresh()
                                    ' ColumnCount is set to ten before each Rows.Add so that cells
                                    ' 0 to 9 exist for the writes that follow; a failure here is
                                    ' ignored.
                                    DGV_CashAndBank.ColumnCount = 10
                                Catch ex As Exception
                                End Try
                                ' The voucher's first row carries date, type, number, party and
                                ' narration. Its pay-head name and amount come from the first pay
                                ' head of the first employee.
                                DGV_CashAndBank.Rows.Add()
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = dtt
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = tvchType
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = tvchNo
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = tpName
                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(7).Value = tnar


                                ' Employee entries sit under category entries, and each holds its
                                ' own list of pay-head allocations.
                                Dim xmllistLedgerEntries As XmlNodeList = xn.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim index As Integer = 0
                                For Each Entry1 As XmlNode In xmllistLedgerEntries

                                    ' The first employee's pay heads are written as they come: the
                                    ' first fills the voucher's row and each further one gets its
                                    ' own row. Two heads with the same name therefore become two
                                    ' rows here.
                                    If index = 0 Then 'for first sl.no

                                        Dim xmlst132 As XmlNodeList = Entry1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim indx12 As Integer = 0
                                        Dim sname As String = ""
                                        Dim samt As String = ""

                                        For Each entryPayHead As XmlNode In xmlst132
                                            If indx12 = 0 Then

                                                Try
                                                    sname = entryPayHead.SelectSingleNode("PAYHEADNAME").InnerText
                                                    samt = entryPayHead.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try

                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = sname

                                                ' The amount text picks the column: text with a
                                                ' minus goes to Debit (cell 4), other text to Credit
                                                ' (cell 5). With an equals sign, only the part
                                                ' between the first and second one is kept and the
                                                ' currency sign with its spacing is dropped, so x =
                                                ' -₹ 800 leaves " 800" in Debit. Without one, the
                                                ' minus is removed, so -1500.00 becomes 1500.00.
                                                ' Leftover spaces and separators are stripped once
                                                ' the ledger's vouchers are all read.
                                                If samt.Contains("-") Then
                                                    If samt.Contains("=") Then
                                                        Dim svalue() As String = samt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = samt.Replace("-", "")
                                                    End If
                                                Else
                                                    If samt.Contains("=") Then
                                                        Dim svalue() As String = samt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = samt
                                                    End If
                                                End If
                                            Else
                                                ' Each further pay head of the first employee adds a
                                                ' row with date, type, number and party but no
                                                ' narration, then follows the same sign rule.
                                                Try
                                                    DGV_CashAndBank.Refresh()
                                                    DGV_CashAndBank.ColumnCount = 10
                                                Catch ex As Exception
                                                End Try
                                                DGV_CashAndBank.Rows.Add()
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = dtt
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = tvchType
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = tvchNo
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = tpName

                                                Try
                                                    sname = entryPayHead.SelectSingleNode("PAYHEADNAME").InnerText
                                                    samt = entryPayHead.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try

                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = sname

                                                If samt.Contains("-") Then
                                                    If samt.Contains("=") Then
                                                        Dim svalue() As String = samt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = samt.Replace("-", "")
                                                    End If
                                                Else
                                                    If samt.Contains("=") Then
                                                        Dim svalue() As String = samt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = samt
                                                    End If
                                                End If
                                            End If
                                            indx12 = indx12 + 1
                                        Next
                                    Else 'for secondsl.no

                                        ' For the second and later employees, each pay head is
                                        ' merged into this voucher's existing rows by name.
                                        ' Amounts of the same head across employees are thus
                                        ' summed into the first row that holds that name.
                                        Dim xmlst132 As XmlNodeList = Entry1.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim indx12 As Integer = 0
                                        Dim sname As String = ""
                                        Dim samt As String = ""

                                        For Each entryPayHead As XmlNode In xmlst132

                                            Try
                                                sname = entryPayHead.SelectSingleNode("PAYHEADNAME").InnerText
                                                samt = entryPayHead.SelectSingleNode("AMOUNT").InnerText

                                            Catch ex As Exception
                                            End Try

                                            Dim ldgNameExists As Boolean = False
                                            Dim rwIndex As Integer = 0

                                            ' Pay-head names are compared as exact text. A match
                                            ' adds this amount to the existing row's Debit or
                                            ' Credit cell through CDec. No match adds a new row.
                                            For r = Rw_Count To DGV_CashAndBank.RowCount - 1
                                                ' Option Strict is off here, so the Object cell is
                                                ' compared as text. An empty cell reads as Nothing,
                                                ' which also equals an empty sname.
                                                If DGV_CashAndBank.Rows(r).Cells(1).Value = sname Then
                                                    ldgNameExists = True
                                                    rwIndex = r
                                                    Exit For
                                                Else
                                                    ldgNameExists = False
                                                End If
                                            Next

                                            If ldgNameExists = True Then
                                                If samt.Contains("-") Then
                                                    If samt.Contains("=") Then
                                                        Dim svalue() As String = samt.Split("=")
                                                        ' Example: a row whose Debit holds 1200 meets a
                                                        ' further -300 for the same head. The minus is
                                                        ' removed, and CDec("1200") + CDec("300") stores
                                                        ' 1500. An empty cell converts as 0.
                                                        DGV_CashAndBank.Rows(rwIndex).Cells(4).Value = CDec(DGV_CashAndBank.Rows(rwIndex).Cells(4).Value) + CDec(svalue(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_CashAndBank.Rows(rwIndex).Cells(4).Value = CDec(DGV_CashAndBank.Rows(rwIndex).Cells(4).Value) + CDec(samt.Replace("-", ""))
                                                    End If
                                                Else
                                                    If samt.Contains("=") Then
                                                        Dim svalue() As String = samt.Split("=")
                                                        DGV_CashAndBank.Rows(rwIndex).Cells(5).Value = CDec(DGV_CashAndBank.Rows(rwIndex).Cells(5).Value) + CDec(svalue(1).Replace(" ₹ ", ""))
                                                    Else
                                                        DGV_CashAndBank.Rows(rwIndex).Cells(5).Value = CDec(DGV_CashAndBank.Rows(rwIndex).Cells(5).Value) + CDec(samt)
                                                    End If
                                                End If
                                            Else
                                                Try
                                                    DGV_CashAndBank.Refresh()
                                                    DGV_CashAndBank.ColumnCount = 10
                                                Catch ex As Exception
                                                End Try
                                                ' A head not yet seen in this voucher adds a row
                                                ' with date, type, number and name only, leaving
                                                ' party and narration empty.
                                                DGV_CashAndBank.Rows.Add()
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = dtt
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = tvchType
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = tvchNo
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = sname

                                                If samt.Contains("-") Then
                                                    If samt.Contains("=") Then
                                                        Dim svalue() As String = samt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = samt.Replace("-", "")
                                                    End If
                                                Else
                                                    If samt.Contains("=") Then
                                                        Dim svalue() As String = samt.Split("=")
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                                    Else
                                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = samt
                                                    End If
                                                End If

                                            End If
                                        Next

                                    End If
                                    index = index + 1
                                Next

                                ' After all employees, this voucher's rows are searched for a
                                ' Salary Payable head, ignoring case. Only when none exists is a
                                ' balancing row added.
                                Dim SalExists As Boolean = False

                                For r = Rw_Count To DGV_CashAndBank.RowCount - 1
                                    If LCase(DGV_CashAndBank.Rows(r).Cells(1).Value) = LCase("Salary Payable") Then
                                        SalExists = True
                                        Exit For
                                    Else
                                        SalExists = False
                                    End If
                                Next
                                If SalExists = False Then
                                    Try
                                        DGV_CashAndBank.Refresh()
                                        DGV_CashAndBank.ColumnCount = 10
                                    Catch ex As Exception
                                    End Try
                                    ' The balancing row gets date, type and number; its name and
                                    ' one amount are filled after the totals are taken.
                                    DGV_CashAndBank.Rows.Add()
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = dtt
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = tvchType
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = tvchNo


                                    ' Nothing assigned to a Decimal gives 0. The totals run over
                                    ' this voucher's rows, including the new row, whose empty
                                    ' amount cells convert as 0 through CDec. Example: Debit 5000
                                    ' and Credit 1200 give 3800 in Credit.
                                    Dim DtotalDAmt As Decimal = Nothing
                                    Dim DtotalCAmt As Decimal = Nothing
                                    For r = Rw_Count To DGV_CashAndBank.RowCount - 1
                                        DtotalDAmt = DtotalDAmt + CDec(DGV_CashAndBank.Rows(r).Cells(4).Value)
                                        DtotalCAmt = DtotalCAmt + CDec(DGV_CashAndBank.Rows(r).Cells(5).Value)
                                    Next

                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = "Salary Payable"
                                    ' A negative difference is written to Debit as a positive
                                    ' amount, so -2000 ends up as a debit of 2000.
                                    If DtotalDAmt - DtotalCAmt < 0 Then
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = DtotalCAmt - DtotalDAmt
                                    Else
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = DtotalDAmt - DtotalCAmt
                                    End If

                                    ' When the totals are equal, the balancing row receives 0 in
                                    ' Credit and is then removed, so a balanced voucher carries no
                                    ' Salary Payable row.
                                    If DtotalDAmt - DtotalCAmt = 0 Then
                                        DGV_CashAndBank.Rows.RemoveAt(DGV_CashAndBank.RowCount - 1)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Else
                            ' A non-payroll voucher starts with one row holding all header fields;
                            ' its ledger lines come from three node lists read in turn.
                            Try
                                DGV_CashAndBank.Refresh()
                                DGV_CashAndBank.ColumnCount = 10
                            Catch ex As Exception
                            End Try
                            DGV_CashAndBank.Rows.Add()
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = dtt
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = tvchType
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = tvchNo
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = tpName
                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(7).Value = tnar


                            ' index carries on across LEDGERENTRIES.LIST, ALLLEDGERENTRIES.LIST
                            ' and the inventory accounting allocations. Only the first entry found
                            ' in any of them fills the voucher's first row. Every later entry, in
                            ' whichever list, adds its own row with party but no narration. A
                            ' voucher with no entries keeps a single row without ledger or amount.
                            Dim xmllistLedgerEntries As XmlNodeList = xn.SelectNodes("LEDGERENTRIES.LIST")

                            Dim index As Integer = 0
                            For Each Entry1 As XmlNode In xmllistLedgerEntries
                                If index = 0 Then
                                    Dim lname As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        lname = Entry1.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = Entry1.SelectSingleNode("AMOUNT").InnerText

                                    Catch ex As Exception
                                    End Try

                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = lname


                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim svalue() As String = Amt.Split("=")
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim svalue() As String = Amt.Split("=")
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amt
                                        End If
                                    End If
                                Else
                                    Try
                                        DGV_CashAndBank.Refresh()
                                        DGV_CashAndBank.ColumnCount = 10
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashAndBank.Rows.Add()
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = dtt
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = tvchType
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = tvchNo
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = tpName

                                    Dim lname As String = ""
                                    Dim Amt As String = ""
                                    Try
                                        lname = Entry1.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = Entry1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = lname

                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim svalue() As String = Amt.Split("=")
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim svalue() As String = Amt.Split("=")
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                        Else
                                            DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amt
                                        End If
                                    End If
                                End If
                                index = index + 1
                            Next

                            Try
                                ' This is the list named in the request's FETCH. When
                                ' LEDGERENTRIES.LIST had no entries, index is still 0 and the
                                ' first entry here fills the opening row.
                                Dim xmlList2ndName As XmlNodeList = xn.SelectNodes("ALLLEDGERENTRIES.LIST")
                                For Each Entry1 As XmlNode In xmlList2ndName
                                    If index = 0 Then
                                        Dim lname As String = ""
                                        Dim Amt As String = ""
                                        Try
                                            lname = Entry1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = Entry1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = lname

                                        If Amt.Contains("-") Then
                                            If Amt.Contains("=") Then
                                                Dim svalue() As String = Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Amt.Contains("=") Then
                                                Dim svalue() As String = Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amt
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_CashAndBank.Refresh()
                                            DGV_CashAndBank.ColumnCount = 10
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashAndBank.Rows.Add()
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = dtt
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = tvchType
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = tvchNo
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = tpName

                                        Dim lname As String = ""
                                        Dim Amt As String = ""
                                        Try
                                            lname = Entry1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = Entry1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = lname

                                        If Amt.Contains("-") Then
                                            If Amt.Contains("=") Then
                                                Dim svalue() As String = Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Amt.Contains("=") Then
                                                Dim svalue() As String = Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amt
                                            End If
                                        End If
                                    End If
                                    index = index + 1
                                Next
                            Catch ex As Exception
                            End Try

                            Try
                                ' Accounting allocations under inventory entries are handled the
                                ' same way and continue the same index.
                                Dim xmlList2ndName As XmlNodeList = xn.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")


                                For Each Entry1 As XmlNode In xmlList2ndName

                                    If index = 0 Then
                                        Dim lname As String = ""
                                        Dim Amt As String = ""
                                        Try
                                            lname = Entry1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = Entry1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = lname

                                        If Amt.Contains("-") Then
                                            If Amt.Contains("=") Then
                                                Dim svalue() As String = Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Amt.Contains("=") Then
                                                Dim svalue() As String = Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amt
                                            End If
                                        End If
                                    Else
                                        Try
                                            DGV_CashAndBank.Refresh()
                                            DGV_CashAndBank.ColumnCount = 10
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashAndBank.Rows.Add()
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(0).Value = dtt
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(2).Value = tvchType
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(3).Value = tvchNo
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(6).Value = tpName

                                        Dim lname As String = ""
                                        Dim Amt As String = ""
                                        Try
                                            lname = Entry1.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt = Entry1.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(1).Value = lname

                                        If Amt.Contains("-") Then
                                            If Amt.Contains("=") Then
                                                Dim svalue() As String = Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = svalue(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                            End If
                                        Else
                                            If Amt.Contains("=") Then
                                                Dim svalue() As String = Amt.Split("=")
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = svalue(1).Replace(" ₹ ", "")
                                            Else
                                                DGV_CashAndBank.Rows(DGV_CashAndBank.RowCount - 1).Cells(5).Value = Amt
                                            End If
                                        End If
                                    End If
                                    index = index + 1
                                Next
                            Catch ex As Exception
                            End Try
                        End If

                    Next
                Catch ex As Exception
                End Try

                ' After each ledger, the list of all ledgers is read over ODBC to fill Parent and
                ' PrimaryGroup. IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and it
                ' picks the matching DSN, with port 9000 in both. Any failure, including Open, is
                ' swallowed, and the two cells stay empty.
                Try
                    Dim con As Odbc.OdbcConnection
                    con = New Odbc.OdbcConnection
                    Dim dt As New DataTable
                    Try
                        If 4 = IntPtr.Size Then
                            con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf 8 = IntPtr.Size Then
                            con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim cmd As String = ""

                    cmd = ("Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers")
                    con.Open()
                    Try
                        Dim da As New Odbc.OdbcDataAdapter(cmd, con)
                        da.Fill(dt)
                    Finally
                        con.Close()
                    End Try

                    ' Every grid row, including rows from ledgers read earlier, is compared with
                    ' every ledger name, ignoring case. row(0) is $Name; row(1) ($Parent) and
                    ' row(2) ($_PrimaryGroup) go to cells 8 and 9. The query runs again for each
                    ' ticked ledger and rewrites the same values.
                    For Each row As DataRow In dt.Rows
                        For i = 0 To DGV_CashAndBank.RowCount - 1
                            If LCase(row(0)) = LCase(DGV_CashAndBank.Rows(i).Cells(1).Value) Then
                                DGV_CashAndBank.Rows(i).Cells(8).Value = row(1)
                                DGV_CashAndBank.Rows(i).Cells(9).Value = row(2)
                            End If
                        Next

                    Next
                Catch ex As Exception

                End Try

                ' Amount cells are reduced to digits and dots: minus signs are removed from Debit
                ' first, then every other character is removed from both cells. Example: "
                ' 1,234.50" becomes 1234.50. Cells holding Nothing are left as they are.
                Try
                    For i = 0 To DGV_CashAndBank.Rows.Count - 1
                        If DGV_CashAndBank.Rows(i).Cells(4).Value IsNot Nothing Then
                            DGV_CashAndBank.Rows(i).Cells(4).Value = DGV_CashAndBank.Rows(i).Cells(4).Value.ToString.Replace("-", "")
                            Dim q As String = DGV_CashAndBank.Rows(i).Cells(4).Value
                            If q <> Nothing Then
                                For Each ch As Char In q
                                    Select Case ch
                                        Case "."
                                        Case "0" To "9"
                                        Case Else
                                            q = q.Replace(ch, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_CashAndBank.Rows(i).Cells(4).Value = q
                        End If

                        If DGV_CashAndBank.Rows(i).Cells(5).Value IsNot Nothing Then
                            Dim q As String = DGV_CashAndBank.Rows(i).Cells(5).Value
                            If q <> Nothing Then
                                For Each ch As Char In q
                                    Select Case ch
                                        Case "."
                                        Case "0" To "9"
                                        Case Else
                                            q = q.Replace(ch, String.Empty)
                                    End Select
                                Next
                            End If
                            DGV_CashAndBank.Rows(i).Cells(5).Value = q
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' Debit and Credit are right-aligned in the grid; this runs once per ledger and
                ' sets the same style each time.
                DGV_CashAndBank.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_CashAndBank.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            Next

            ' With no rows after all ledgers, a sheet is still added and named and
            ' ShtReadyToAddStatus becomes No. The method then ends before the paste, the grouping
            ' query and the column removal.
            If DGV_CashAndBank.RowCount = 0 Then
                ShtReadyToAddStatus = "No"

                GlobalVariable1.EndProgressBar()
                ' Worksheets.Add with the first argument left out and the active sheet as the
                ' second places the new sheet after the active one and makes it active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sname As String = GlobalVariable1.Monthly_ShtName
                Try
                    ' The name comes from GlobalVariable1.ListOfSheetNames for Monthly_ShtName. If
                    ' the lookup or the rename throws, the current SheetFileName plus the current
                    ' second (0 to 59) is used instead, so Bank and 7 give Bank7. Org_ShtName
                    ' keeps the name the sheet actually holds.
                    SheetFileName = GlobalVariable1.ListOfSheetNames(sname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_ShtName = SheetFileName
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName & Now.Second
                    SheetFileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Org_ShtName = SheetFileName
                End Try
                Exit Sub
            End If

            ShtReadyToAddStatus = "Yes"
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                         Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Dim sname1 As String = GlobalVariable1.Monthly_ShtName
            Try
                ' Same naming rule as in the empty case. Org_ShtName set here later serves as the
                ' query's table name, the sheet to delete, and the final name of the output sheet.
                SheetFileName = GlobalVariable1.ListOfSheetNames(sname1)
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

            'Paste Header

            For i = 0 To DGV_CashAndBank.Columns.Count - 1
                ' Grid header texts fill row 1 from column A onward. The grouping query refers to
                ' columns by these names, so they must read Date through PrimaryGroup in grid
                ' order.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i + 1)) = DGV_CashAndBank.Columns(i).HeaderText.ToString

            Next

            Dim oWorksheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim oSheet As Object = oWorksheet1

            oSheet.Range("A1", misValue).EntireRow.Font.Bold = True

            ' The grid is copied as tab-separated Unicode text without headers and pasted in one
            ' step from A2. The target's right edge is the letter ConvertToLetter gives for the
            ' column count, and its bottom row is RowCount + 1, so 250 grid rows end on sheet row
            ' 251. The clipboard is cleared after the paste.
            DGV_CashAndBank.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_CashAndBank.SelectAll()

            Dim c As String = TryCast(DGV_CashAndBank.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(c, TextDataFormat.UnicodeText)

            oSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_CashAndBank.ColumnCount) & DGV_CashAndBank.RowCount + 1, misValue).Select()
            oSheet.Paste()

            Clipboard.Clear()

            oSheet = Nothing
            releaseObject1(oWorksheet1)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

            ' With row 2 selected, FreezePanes keeps row 1 in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Columns were autofitted just before, and any used column wider than 80 is capped at
            ' 80 with wrapping turned on.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            ' Columns A, D and E are set back to right alignment after the left alignment given to
            ' the used range above; any error is ignored.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            'Freeze header row
            GlobalVariable1.FreezeHeaderRow()
            ' E and F hold Debit and Credit and get the Comma number style.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                ' Removes the fallback XML file from the parse step, if one was written for any
                ' ledger.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                If responseString = Nothing Then
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

            Catch ex As Exception
            End Try


        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        ' ClassOutputFile stays Nothing unless FrmResultsEarlyBinding returns True; in that case
        ' the deletion of the pasted sheet is skipped.
        Dim ClassOutputFile As String = Nothing

        Try
            GlobalVariable1.GFName = "CashBank_Duplicates"
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            ' Grouping on all ten columns, with First on each, returns one row per distinct
            ' combination. Voucher lines repeated exactly, for example a voucher read through two
            ' ticked ledgers, therefore appear once. The pasted sheet is addressed as
            ' [Org_ShtName$], the usual worksheet table form for queries on a workbook.
            Dim FuncString1 As String = "SELECT First([pf].[Date]) as [Date],First([pf].[Particulars]) as [Particulars],First([pf].[VchType]) as [VchType], First([pf].[VchNo]) as [VchNo],First([pf].[Debit]) as [Debit],First([pf].[Credit]) as [Credit],First([pf].[PartyLedgerName]) as [PartyLedgerName], First([pf].[Narration]) as [Narration],First([pf].[Parent]) as [Parent],First([pf].[PrimaryGroup]) as [PrimaryGroup] FROM [" & Org_ShtName & "$] pf" & "  Group By" & " [pf].[Date],[pf].[Particulars],[pf].[VchType],[pf].[VchNo],[pf].[Debit],[pf].[Credit], " & "[pf].[PartyLedgerName],[pf].[Narration],[pf].[Parent],[pf].[PrimaryGroup]"

            GlobalVariable1.gREQryStr = FuncString1

            Dim frm As New FrmNavigate
            With frm
                ' The query and the workbook path are left in GlobalVariable1 fields before
                ' FrmResultsEarlyBinding is called. When the first table of cDs has no rows, the
                ' method ends with a message; otherwise classification and export run, and the
                ' export leaves its output sheet active.
                If GlobalVariable1.FrmResultsEarlyBinding() Then

                    If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    .LoadClassify()
                    .ExportToExcel()
                    ClassOutputFile = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
                Try
                    ' Once the export has run, the intermediate sheet is deleted before the output
                    ' sheet takes its name at the end of the next block, because two sheets cannot
                    ' share a name. Alerts are off, so no prompt appears.
                    If ClassOutputFile IsNot Nothing Then Globals.ThisAddIn.Application.Sheets(Org_ShtName).Delete
                    Globals.ThisAddIn.Application.Sheets(ClassOutputFile & "").Activate
                Catch ex As Exception

                End Try

                Try

                    ' If the output sheet already starts with a Date header, only A1's formatting
                    ' is reset. Otherwise a row is inserted at the top, the ten header names are
                    ' written in A1 to J1, and they are bolded and centred.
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
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlDown,
                                                    CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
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

                        ' Selects from A1 to the last filled cell going right, which is the header
                        ' row just written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True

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

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    End If
                Catch ex As Exception

                End Try

                Try
                    Dim Used_Col As Integer = 0
                    ' Used_Col holds the number of used rows. A used-range address such as
                    ' $A$1:$J$251 splits at the colon into $J$251, and removing the dollar signs
                    ' gives J251, so the sort covers A1:J251. A single-cell used range has no
                    ' colon, and the index into strAry1 throws into the empty Catch.
                    Used_Col = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim UsedRg1 As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    Dim strAry1() As String
                    strAry1 = UsedRg1.Split(":")
                    strAry1(1) = strAry1(1).Replace("$", "")
                    Globals.ThisAddIn.Application.Range("A1:" & strAry1(1) & "").Select()
                    ' Rows are sorted ascending by Date, VchType and VchNo, with row 1 treated as
                    ' the header.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ClassOutputFile & "").Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ClassOutputFile & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A" & Used_Col & ""), SortOn:=Excel.XlSortOn.xlSortOnValues,
                                                                                    Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ClassOutputFile & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("C2:C" & Used_Col & ""), SortOn:=Excel.XlSortOn.xlSortOnValues,
                                                                                    Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ClassOutputFile & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D" & Used_Col & ""), SortOn:=Excel.XlSortOn.xlSortOnValues,
                                                                                    Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ClassOutputFile & "").Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & strAry1(1) & ""))
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With

                    Globals.ThisAddIn.Application.Range("H1").Select()

                    ' H holds Narration in the header order, so it gets a fixed width of 80 with
                    ' wrapping.
                    Globals.ThisAddIn.Application.Columns("H:H").ColumnWidth = 80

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
            ' Columns are checked from 15 down to 1, so a deletion only shifts columns already
            ' checked. Going left to right, the column after a deleted one would slide into the
            ' slot just checked and be skipped. Each unticked option removes any column whose
            ' row-1 text matches its header name exactly.
            Dim ColNo As Integer = 15
            Do While ColNo >= 1
                If Chk_Trans_PriGrp_MW1_Bank.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value = "PrimaryGroup" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColNo).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If Chk_Trans_Parent_MW1_Bank.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value = "Parent" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColNo).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If Chk_ShowNarrations_MW1_Bank.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value = "Narration" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColNo).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If

                If Chk_PartyLedName_MW1_Bank.Checked = False Then
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value = "PartyLedgerName" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColNo).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                End If
                ColNo = ColNo - 1
            Loop
        Catch ex As Exception

        End Try

        Del_EmpCol()
        ' Stops the progress bar started before the ledger loop.
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
