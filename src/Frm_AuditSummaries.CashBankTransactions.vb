' Builds a cash and bank transactions report in Excel. For each checked ledger in Chk_Grpledger,
' the code sends an XML collection request through GlobalVariable1, parses the vouchers that come
' back and adds one grid row per ledger entry; payroll vouchers are split by pay head and closed
' with a Salary Payable balancing row. After all ledgers, the grid is pasted into a new worksheet
' and formatted. A grouping query over the CashBank_Details sheet then runs through FrmNavigate to
' collapse identical rows, and that sheet is sorted and trimmed. The steps share state through the
' form fields Ledger, SheetFileName and Org_ShtName and through GlobalVariable1 fields that are
' set before the calls that follow them.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Xml

Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Partial Public Class Frm_AuditSummaries
    Inherits Form

    ''' <summary>
    ''' Takes no arguments. It reads the controls Chk_Grpledger, Rb_TallyGateway, Rb_Custom,
    ''' Dtp_StartDate and Dtp_EndDate, fills DGV_CashBankTransactions, and leaves its results in
    ''' Excel worksheets and in the form fields Ledger, SheetFileName and Org_ShtName. Each new
    ''' sheet is added after whichever sheet is active when it is created, so the starting workbook
    ''' and sheet decide where the output lands.
    ''' </summary>
    Private Sub CashBankTransactions()
        ' Alerts and screen updating are switched off for the run. Within this method, screen
        ' updating comes back on only in the outer Catch and on the no-records exit, and alerts
        ' come back on only in the outer Catch. Right after that Catch, both are switched off
        ' again.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The checked list must hold its ledger names before the loop below runs. Every item is
        ' then checked, so vouchers are fetched for all listed ledgers whatever the user had
        ' selected. An error while checking items is ignored, and the loop uses whatever ends up
        ' checked.
        LoadLedgers4CashBankTransactions()
        Try
            For i As Integer = 0 To Chk_Grpledger.Items.Count - 1
                Chk_Grpledger.SetItemChecked(i, True)
            Next
        Catch ex As Exception
        End Try

        Try
            ' The progress bar starts here and is restarted once per ledger further down. The
            ' early exits that show a message all stop it before leaving.
            GlobalVariable1.StartProgressBar1()

            ' response outlives the ledger loop. After the loop it still holds the last ledger's
            ' response, which the no-records check near the end of the main Try reads.
            Dim response As String = Nothing
            ' RequestXML is cleared once, before the first ledger, not at the start of each
            ' ledger.
            GlobalVariable1.RequestXML = Nothing
            ' The grid is cleared once, before the ledger loop, so rows from every ledger collect
            ' in it and are exported together.
            DGV_CashBankTransactions.Rows.Clear()
            For Each ledgerItem In Chk_Grpledger.CheckedItems
                ' Ledger is a form field, not a local. After the loop it holds the last ledger's
                ' name in its escaped form.
                Ledger = ledgerItem.ToString

                ' The ledger name goes between literal double quotes inside CHILDOF. A bare '&' or
                ' '<' would make the request invalid XML, so '&', '<' and '>' become '&amp;',
                ' '&lt;' and '&gt;'. Quotes and apostrophes are removed only for names that
                ' contain '&', '<', '>' or a double quote.
                If Ledger.Contains("&") Or Ledger.Contains("""") Or Ledger.Contains("<") Or Ledger.Contains(">") Then
                    Try
                        ' Example of the escaping: R&D <Main> becomes R&amp;D &lt;Main&gt;, and
                        ' A's & B becomes As &amp; B because the apostrophe is dropped once an
                        ' ampersand is present.
                        Ledger = Ledger.Replace("&", "&amp;")
                        Ledger = Ledger.Replace("<", "&lt;")
                        Ledger = Ledger.Replace(">", "&gt;")
                        Ledger = Ledger.Replace("'", "")
                        Ledger = Ledger.Replace("""", "")
                    Catch ex As Exception

                    End Try
                Else
                    Ledger = Ledger
                End If

                ''''Call Response string

                Try
                    ' Either request asks for the VOUCHERS:LEDGER collection whose CHILDOF is this
                    ' ledger, fetching ledger entries, party name and narration, with EXPLODEFLAG
                    ' set to Yes. With Rb_TallyGateway the request carries no period. If neither
                    ' radio button is checked, RequestXML is not assigned in this pass of the
                    ' loop.
                    If Rb_TallyGateway.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Custom.Checked = True Then
                        ' With Rb_Custom, SVFROMDATE and SVTODATE are built as day/month/year from
                        ' the two date pickers. The parts have no zero padding, and the value sits
                        ' between literal double quotes inside the element.
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Vouchers of Party</ID></HEADER><BODY><DESC><STATICVARIABLES><SVFROMDATE TYPE=""Date"">""" & CStr(Dtp_StartDate.Value.Day) & "/" & CStr(Dtp_StartDate.Value.Month) & "/" & CStr(Dtp_StartDate.Value.Year) & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & CStr(Dtp_EndDate.Value.Day) & "/" & CStr(Dtp_EndDate.Value.Month) & "/" & CStr(Dtp_EndDate.Value.Year) & """</SVTODATE><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><COLLECTION NAME=""Vouchers of Party"" ISMODIFY=""No""><TYPE>VOUCHERS:LEDGER</TYPE><CHILDOF>""" & Ledger & """</CHILDOF><FETCH>ALLLEDGERENTRIES.LIST,PARTYNAME,Narration</FETCH></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                    response = Nothing
                    ' Response_TallyRequest is called with no arguments right after RequestXML is
                    ' assigned, and its return value is the raw XML text handled below. Any
                    ' exception from building the request or from this call reaches the handler
                    ' further down, which ends the whole method.
                    response = GlobalVariable1.Response_TallyRequest()
                    Try
                        ' Every question mark is removed from the text. If the response is
                        ' Nothing, Replace throws and the error is swallowed. response then stays
                        ' Nothing, so the empty check below skips this ledger.
                        response = response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A connection failure ends the whole method at once. No worksheet is written
                    ' for ledgers already fetched, and DisplayAlerts and ScreenUpdating stay
                    ' False.
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                ' The progress bar is restarted for each ledger, after the response has arrived
                ' and before it is parsed.
                GlobalVariable1.STartProgressBar()

                ' In Visual Basic an empty string also equals Nothing here. An empty or missing
                ' response for a ledger skips that ledger and keeps the rows already gathered
                ' for earlier ledgers.
                If response = Nothing Then
                    Continue For
                End If


                Try
                    Dim input As String = response
                    ' Encoded line breaks and &quot; entities are removed before parsing.
                    ' Narrations therefore lose their line breaks and double quotes.
                    Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim output As String = regex.Replace(input, "")
                    response = output
                Catch ex As Exception

                End Try

                Try
                    ' Character code 5 is not allowed in an XML 1.0 document, so it becomes a
                    ' space before loading. Left in, it would make the load below fail and send
                    ' the text to the file fallback.
                    response = response.Replace(Chr(5), " ")
                Catch ex As Exception

                End Try


                Try
                    'Load the Tally Response xml in xml document object 
                    Dim doc As New XmlDocument()

                    Try
                        ' The document is first loaded from the string. If that throws,
                        ' GetNewXMLFile receives the response and the document is loaded from
                        ' test_Db.XML under pfFolderPath, the same file deleted once all ledgers
                        ' are done. If the fallback load also fails, the enclosing Catch skips
                        ' every voucher of this ledger, but the amount cleanup over the grid still
                        ' runs.
                        doc.Load(New System.IO.StringReader(response))
                    Catch ex As Exception
                        GetNewXMLFile(response)
                        doc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End Try

                    ' The path is absolute, so only VOUCHER elements directly under
                    ' ENVELOPE/BODY/DATA/COLLECTION are read. Each one yields at least one grid
                    ' row unless an error stops its processing first.
                    Dim HostinGPath As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/COLLECTION/VOUCHER")

                    For Each mediaSummaryNode As XmlNode In HostinGPath

                        ' These defaults apply when a child element is missing: empty strings for
                        ' date, type, number and party, Nothing for the narration and the
                        ' formatted date, and NO for the optional flag.
                        Dim MtDt As String = ""
                        Dim vchtypeName As String = ""
                        Dim VchNo As String = ""
                        Dim VchParty As String = ""
                        Dim VchNarration As String = Nothing
                        Dim DtStr As String = Nothing
                        Dim IsOptional As String = "NO"

                        ' The four reads share one Try, so a missing element stops the reads after
                        ' it: without VOUCHERNUMBER, ISOPTIONAL is never read and the number stays
                        ' empty. A missing element makes SelectSingleNode return Nothing, so
                        ' InnerText throws. An optional voucher gets its number prefixed, so 12
                        ' becomes (Optional)12, and the Yes test ignores letter case.
                        Try
                            MtDt = mediaSummaryNode.SelectSingleNode("DATE").InnerText

                            vchtypeName = mediaSummaryNode.SelectSingleNode("VOUCHERTYPENAME").InnerText

                            VchNo = mediaSummaryNode.SelectSingleNode("VOUCHERNUMBER").InnerText
                            IsOptional = mediaSummaryNode.SelectSingleNode("ISOPTIONAL").InnerText
                            If LCase(IsOptional) = LCase("Yes") Then
                                VchNo = "(Optional)" & VchNo
                            End If
                        Catch ex As Exception

                        End Try

                        Try

                            ' A missing PARTYNAME makes InnerText throw on Nothing. The error is
                            ' swallowed and the party stays an empty string.
                            VchParty = mediaSummaryNode.SelectSingleNode("PARTYNAME").InnerText
                        Catch ex As Exception

                        End Try

                        Try

                            ' A missing NARRATION leaves VchNarration as Nothing, so the narration
                            ' cell of the first row stays empty.
                            VchNarration = mediaSummaryNode.SelectSingleNode("NARRATION").InnerText
                        Catch ex As Exception
                        End Try
                        Try

                            ' A voucher without a date keeps DtStr empty. DATE is read as
                            ' YYYYMMDD: characters 0-3 are the year, 4-5 the month and 6-7 the day.
                            If Not MtDt Is Nothing AndAlso MtDt <> "" Then
                                ' The next line overwrites the CDate result, so this call only
                                ' decides which path builds DtStr. Both paths give the same day,
                                ' month name and year text. A DATE shorter than eight characters
                                ' makes Substring throw here and again in the Catch. That second
                                ' error escapes to the ledger-level handler, and the remaining
                                ' vouchers of this ledger are dropped.
                                DtStr = CStr(CDate(MtDt.Substring(6, 2) & "/" & MtDt.Substring(4, 2) & "/" & MtDt.Substring(0, 4)))
                                DtStr = MtDt.Substring(6, 2) & " " & getMonthName(MtDt.Substring(4, 2)) & " " & MtDt.Substring(0, 4)
                            End If
                        Catch ex As Exception
                            DtStr = MtDt.Substring(6, 2) & " " & getMonthName(MtDt.Substring(4, 2)) & " " & MtDt.Substring(0, 4)
                        End Try
                        ' Vouchers whose type is payroll, in any letter case, are broken down by
                        ' employee pay heads. Every other type is listed by its ledger entries in
                        ' the Else branch.
                        If LCase(vchtypeName) = LCase("payroll") Then
                            ' RcCnt is the row count before this voucher adds any rows. The
                            ' pay-head search and the Salary Payable sums below start at this
                            ' index, so rows of earlier vouchers are never merged or summed in.
                            Dim RcCnt As Integer = DGV_CashBankTransactions.RowCount

                            Try

                                Try
                                    DGV_CashBankTransactions.Refresh()
                                    ' Setting ColumnCount to 11 before each Rows.Add gives every
                                    ' row cells 0 to 10, and errors from setting it are ignored.
                                    ' Cells used: 0 date text, 1 ledger or pay-head name, 2
                                    ' voucher type, 3 voucher number, 4 amounts that carry a minus
                                    ' sign, 5 other amounts, 6 party, 7 narration, 10 bank
                                    ' transaction type. Cells 8 and 9 are never written by this
                                    ' method.
                                    DGV_CashBankTransactions.ColumnCount = 11
                                Catch ex As Exception

                                End Try
                                ' This first row of the payroll voucher holds the party and
                                ' narration. Rows added later for the same voucher repeat the
                                ' date, type and number but never the narration.
                                DGV_CashBankTransactions.Rows.Add()

                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(0).Value = DtStr
                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(2).Value = vchtypeName
                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(3).Value = VchNo
                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(6).Value = VchParty
                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(7).Value = VchNarration
                                ' Each EMPLOYEEENTRIES.LIST under CATEGORYENTRY.LIST is one
                                ' employee, and the first employee's pay heads each get their own
                                ' row. For later employees, a pay head whose name already appears
                                ' in this voucher's rows is added into that row, and only new
                                ' names get new rows. Two employees with Basic of 3000 and 2000
                                ' therefore end in one Basic row of 5000.
                                Dim LegerNodes11 As XmlNodeList = mediaSummaryNode.SelectNodes("CATEGORYENTRY.LIST/EMPLOYEEENTRIES.LIST")
                                Dim cntrLdg_E2 As Integer = 0
                                For Each LedgerNode11 As XmlNode In LegerNodes11

                                    If cntrLdg_E2 = 0 Then
                                        Dim LegerNode_EN11 As XmlNodeList = LedgerNode11.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim cntrLdg_E33 As Integer = 0
                                        Dim PHNm11 As String = ""
                                        Dim AmtDr11 As String = ""
                                        For Each LedgerNode_EN3 As XmlNode In LegerNode_EN11
                                            ' The first allocation of the first employee fills the
                                            ' row added above. Each later allocation of that
                                            ' employee adds a row of its own, which carries the
                                            ' party.
                                            If cntrLdg_E33 = 0 Then

                                                Try
                                                    ' PHNm11 and AmtDr11 are declared once per employee.
                                                    ' If PAYHEADNAME is missing, AMOUNT is not read
                                                    ' either, and the previous allocation's name and
                                                    ' amount are written again.
                                                    PHNm11 = LedgerNode_EN3.SelectSingleNode("PAYHEADNAME").InnerText
                                                    AmtDr11 = LedgerNode_EN3.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = PHNm11
                                                ' An amount with a minus sign anywhere in its text
                                                ' goes to cell 4, and any other amount goes to cell
                                                ' 5. If the text has an equals sign, only the part
                                                ' after the first one is kept and the currency
                                                ' marker is cut: 'X = -₹ 800' leaves ' 800', and 'X
                                                ' = ₹ 800' leaves '800'. Without an equals sign, a
                                                ' negative amount just loses its minus signs.
                                                ' Remaining spaces and other symbols are stripped by
                                                ' the cleanup after each ledger.
                                                If AmtDr11.Contains("-") Then
                                                    If AmtDr11.Contains("=") Then
                                                        Dim amtTemp() As String
                                                        amtTemp = AmtDr11.Split("=")
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = AmtDr11.Replace("-", "")
                                                    End If
                                                Else
                                                    If AmtDr11.Contains("=") Then
                                                        Dim amtTemp() As String
                                                        amtTemp = AmtDr11.Split("=")
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                                    Else
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = AmtDr11
                                                    End If

                                                End If


                                            Else

                                                Try
                                                    DGV_CashBankTransactions.Refresh()
                                                    DGV_CashBankTransactions.ColumnCount = 11
                                                Catch ex As Exception

                                                End Try
                                                DGV_CashBankTransactions.Rows.Add()
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(0).Value = DtStr
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(2).Value = vchtypeName
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(3).Value = VchNo
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(6).Value = VchParty

                                                Try
                                                    PHNm11 = LedgerNode_EN3.SelectSingleNode("PAYHEADNAME").InnerText
                                                    AmtDr11 = LedgerNode_EN3.SelectSingleNode("AMOUNT").InnerText
                                                Catch ex As Exception
                                                End Try
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = PHNm11
                                                If AmtDr11.Contains("-") Then
                                                    If AmtDr11.Contains("=") Then
                                                        Dim amtTemp() As String
                                                        amtTemp = AmtDr11.Split("=")
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = AmtDr11.Replace("-", "")
                                                    End If
                                                Else
                                                    If AmtDr11.Contains("=") Then
                                                        Dim amtTemp() As String
                                                        amtTemp = AmtDr11.Split("=")
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                                    Else
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = AmtDr11
                                                    End If

                                                End If


                                            End If

                                            cntrLdg_E33 = cntrLdg_E33 + 1
                                        Next
                                    Else
                                        ' For the second and later employees, each allocation is
                                        ' looked up by pay-head name among this voucher's rows
                                        ' before anything is added.
                                        Dim LegerNode_EN11 As XmlNodeList = LedgerNode11.SelectNodes("PAYHEADALLOCATIONS.LIST")
                                        Dim cntrLdg_E33 As Integer = 0
                                        Dim PHNm11 As String = ""
                                        Dim AmtDr11 As String = ""
                                        For Each LedgerNode_EN3 As XmlNode In LegerNode_EN11
                                            Try
                                                PHNm11 = LedgerNode_EN3.SelectSingleNode("PAYHEADNAME").InnerText
                                                AmtDr11 = LedgerNode_EN3.SelectSingleNode("AMOUNT").InnerText
                                            Catch ex As Exception
                                            End Try

                                            Dim CurrVchFound As Boolean = False
                                            Dim CurrvchRowINd As Integer = 0
                                            ' The search runs from RcCnt to the last row and stops
                                            ' at the first row whose name cell equals the pay
                                            ' head. CurrVchFound is reset on each miss, but the
                                            ' Exit For means a match is never overwritten.
                                            For r As Integer = RcCnt To DGV_CashBankTransactions.RowCount - 1
                                                If DGV_CashBankTransactions.Rows(r).Cells(1).Value = PHNm11 Then
                                                    CurrVchFound = True
                                                    CurrvchRowINd = r
                                                    Exit For
                                                Else
                                                    CurrVchFound = False
                                                End If
                                            Next
                                            If CurrVchFound = True Then

                                                If AmtDr11.Contains("-") Then
                                                    If AmtDr11.Contains("=") Then
                                                        Dim amtTemp() As String
                                                        amtTemp = AmtDr11.Split("=")
                                                        ' Merging converts both the stored text and the new
                                                        ' amount with CDec and writes back a Decimal. An
                                                        ' empty cell converts to 0, so a pay head that is a
                                                        ' credit for one employee and a debit for another
                                                        ' fills both cells. A value CDec cannot read throws
                                                        ' to the voucher's Catch, and the Salary Payable
                                                        ' step is skipped for this voucher.
                                                        DGV_CashBankTransactions.Rows(CurrvchRowINd).Cells(4).Value = CDec(DGV_CashBankTransactions.Rows(CurrvchRowINd).Cells(4).Value) + CDec(amtTemp(1).Replace("-₹ ", ""))
                                                    Else
                                                        DGV_CashBankTransactions.Rows(CurrvchRowINd).Cells(4).Value = CDec(DGV_CashBankTransactions.Rows(CurrvchRowINd).Cells(4).Value) + CDec(AmtDr11.Replace("-", ""))
                                                    End If
                                                Else
                                                    If AmtDr11.Contains("=") Then
                                                        Dim amtTemp() As String
                                                        amtTemp = AmtDr11.Split("=")
                                                        DGV_CashBankTransactions.Rows(CurrvchRowINd).Cells(5).Value = CDec(DGV_CashBankTransactions.Rows(CurrvchRowINd).Cells(5).Value) + CDec(amtTemp(1).Replace(" ₹ ", ""))

                                                    Else
                                                        DGV_CashBankTransactions.Rows(CurrvchRowINd).Cells(5).Value = CDec(DGV_CashBankTransactions.Rows(CurrvchRowINd).Cells(5).Value) + CDec(AmtDr11)
                                                    End If

                                                End If

                                            Else
                                                Try
                                                    DGV_CashBankTransactions.Refresh()
                                                    DGV_CashBankTransactions.ColumnCount = 11
                                                Catch ex As Exception

                                                End Try
                                                ' A pay head first met on a later employee gets a
                                                ' row with date, type, number and name only. Party
                                                ' and narration stay empty.
                                                DGV_CashBankTransactions.Rows.Add()
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(0).Value = DtStr
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(2).Value = vchtypeName
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(3).Value = VchNo
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = PHNm11
                                                If AmtDr11.Contains("-") Then
                                                    If AmtDr11.Contains("=") Then
                                                        Dim amtTemp() As String
                                                        amtTemp = AmtDr11.Split("=")
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                                    Else
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = AmtDr11.Replace("-", "")
                                                    End If
                                                Else
                                                    If AmtDr11.Contains("=") Then
                                                        Dim amtTemp() As String
                                                        amtTemp = AmtDr11.Split("=")
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                                    Else
                                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = AmtDr11
                                                    End If

                                                End If
                                            End If
                                        Next
                                    End If

                                    cntrLdg_E2 = cntrLdg_E2 + 1
                                Next
                                ' If none of this voucher's rows is named Salary Payable, in any
                                ' letter case, a balancing row is added below.
                                Dim chk_Sal_Pay_On_Emp As Boolean = False
                                For r_E As Integer = RcCnt To DGV_CashBankTransactions.RowCount - 1
                                    If LCase(DGV_CashBankTransactions.Rows(r_E).Cells(1).Value) = LCase("Salary Payable") Then
                                        chk_Sal_Pay_On_Emp = True
                                        Exit For
                                    End If
                                Next
                                If chk_Sal_Pay_On_Emp = False Then
                                    Try
                                        DGV_CashBankTransactions.Refresh()
                                        DGV_CashBankTransactions.ColumnCount = 11
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashBankTransactions.Rows.Add()
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(0).Value = DtStr
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(2).Value = vchtypeName
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(3).Value = VchNo
                                    ' The balancing row is added before summing. Its amount cells
                                    ' are still empty and count as 0, so the sums cover only the
                                    ' pay-head rows this voucher added.
                                    Dim DrSum As Decimal = 0.0
                                    Dim CrSum As Decimal = 0.0
                                    For r As Integer = RcCnt To DGV_CashBankTransactions.RowCount - 1
                                        DrSum = DrSum + CDec(DGV_CashBankTransactions.Rows(r).Cells(4).Value)
                                        CrSum = CrSum + CDec(DGV_CashBankTransactions.Rows(r).Cells(5).Value)
                                    Next
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = "Salary Payable"

                                    ' A positive difference goes into the credit column. With debits
                                    ' of 5000 and credits of 800, Salary Payable gets 4200. A
                                    ' negative difference goes into the debit column as a positive
                                    ' amount.
                                    If (DrSum - CrSum) >= 0 Then
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = DrSum - CrSum
                                    Else
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = CrSum - DrSum
                                    End If
                                    ' A zero difference is first written into cell 5 and the row
                                    ' is then removed, so a balanced voucher ends with no Salary
                                    ' Payable row.
                                    If (DrSum - CrSum) = 0 Then
                                        DGV_CashBankTransactions.Rows.RemoveAt(DGV_CashBankTransactions.RowCount - 1)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Else


                            ' Any other voucher type starts with one row holding the voucher's
                            ' date, type, number, party and narration. The first ledger entry
                            ' found fills in its name and amount.
                            Try
                                DGV_CashBankTransactions.Refresh()
                                DGV_CashBankTransactions.ColumnCount = 11
                            Catch ex As Exception

                            End Try
                            DGV_CashBankTransactions.Rows.Add()

                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(0).Value = DtStr
                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(2).Value = vchtypeName
                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(3).Value = VchNo
                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(6).Value = VchParty
                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(7).Value = VchNarration
                            ' Entries are read from LEDGERENTRIES.LIST, then
                            ' ALLLEDGERENTRIES.LIST, then
                            ' ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST, and cntrLdg_E
                            ' counts across all three lists. Only the very first entry found
                            ' writes into the row added above, and every later one adds a row. A
                            ' voucher with no entries in any list keeps that single row with an
                            ' empty name and no amount.
                            Dim LegerNodes1 As XmlNodeList = mediaSummaryNode.SelectNodes("LEDGERENTRIES.LIST")
                            Dim cntrLdg_E As Integer = 0
                            Dim LeName As String = ""
                            Dim Amt As String = ""

                            For Each LedgerNode1 As XmlNode In LegerNodes1
                                If cntrLdg_E = 0 Then
                                    LeName = ""
                                    Amt = ""
                                    Try
                                        LeName = LedgerNode1.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt = LedgerNode1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    ' If LEDGERNAME is missing, AMOUNT is not read either. The row
                                    ' gets an empty name, and cell 5 gets an empty string.
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = LeName
                                    If Amt.Contains("-") Then
                                        If Amt.Contains("=") Then
                                            Dim amtTemp() As String
                                            amtTemp = Amt.Split("=")
                                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = Amt.Replace("-", "")
                                        End If
                                    Else
                                        If Amt.Contains("=") Then
                                            Dim amtTemp() As String
                                            amtTemp = Amt.Split("=")
                                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                        Else
                                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = Amt
                                        End If

                                    End If


                                Else
                                    Try
                                        DGV_CashBankTransactions.Refresh()
                                        DGV_CashBankTransactions.ColumnCount = 11
                                    Catch ex As Exception

                                    End Try
                                    DGV_CashBankTransactions.Rows.Add()
                                    ' Later entries repeat the date, type, number and party, but
                                    ' not the narration.
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(0).Value = DtStr
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(2).Value = vchtypeName
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(3).Value = VchNo
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(6).Value = VchParty
                                    Dim ledName2 As String = ""
                                    Dim Amt2 As String = ""
                                    Try
                                        ledName2 = LedgerNode1.SelectSingleNode("LEDGERNAME").InnerText
                                        Amt2 = LedgerNode1.SelectSingleNode("AMOUNT").InnerText
                                    Catch ex As Exception
                                    End Try
                                    DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = ledName2
                                    If Amt2.Contains("-") Then
                                        If Amt2.Contains("=") Then
                                            Dim amtTemp() As String
                                            amtTemp = Amt2.Split("=")
                                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                        Else
                                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = Amt2.Replace("-", "")
                                        End If
                                    Else
                                        If Amt2.Contains("=") Then
                                            Dim amtTemp() As String
                                            amtTemp = Amt2.Split("=")
                                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                        Else
                                            DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = Amt2
                                        End If

                                    End If


                                End If
                                cntrLdg_E = cntrLdg_E + 1
                            Next
                            Try
                                ' This list has its own Try, so an error here drops only its
                                ' remaining entries, and the inventory allocations are still read.
                                Dim LegerNodes As XmlNodeList = mediaSummaryNode.SelectNodes("ALLLEDGERENTRIES.LIST")
                                Dim ledName As String = ""
                                Dim Amt1 As String = ""
                                For Each LedgerNode As XmlNode In LegerNodes

                                    If cntrLdg_E = 0 Then
                                        ledName = ""
                                        Amt1 = ""
                                        Try
                                            ledName = LedgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt1 = LedgerNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = ledName
                                        If Amt1.Contains("-") Then
                                            If Amt1.Contains("=") Then
                                                Dim amtTemp() As String
                                                amtTemp = Amt1.Split("=")
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = Amt1.Replace("-", "")
                                            End If
                                        Else
                                            If Amt1.Contains("=") Then
                                                Dim amtTemp() As String
                                                amtTemp = Amt1.Split("=")
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                            Else
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = Amt1
                                            End If

                                        End If
                                        ' Cell 10 takes TRANSACTIONTYPE from the first
                                        ' BANKALLOCATIONS.LIST inside the entry, and entries
                                        ' without one get Nothing. Only entries from
                                        ' ALLLEDGERENTRIES.LIST ever fill cell 10.
                                        Dim ChqNo As String = Nothing
                                        Try
                                            ChqNo = LedgerNode.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(10).Value = ChqNo
                                    Else


                                        Try
                                            DGV_CashBankTransactions.Refresh()
                                            DGV_CashBankTransactions.ColumnCount = 11
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashBankTransactions.Rows.Add()
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(0).Value = DtStr
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(2).Value = vchtypeName
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(3).Value = VchNo
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(6).Value = VchParty
                                        Dim ledName2 As String = ""
                                        Dim Amt2 As String = ""
                                        Try
                                            ledName2 = LedgerNode.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt2 = LedgerNode.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = ledName2
                                        If Amt2.Contains("-") Then
                                            If Amt2.Contains("=") Then
                                                Dim amtTemp() As String
                                                amtTemp = Amt2.Split("=")
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = Amt2.Replace("-", "")
                                            End If
                                        Else
                                            If Amt2.Contains("=") Then
                                                Dim amtTemp() As String
                                                amtTemp = Amt2.Split("=")
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                            Else
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = Amt2
                                            End If

                                        End If
                                        Dim ChqNo As String = Nothing
                                        Try
                                            ChqNo = LedgerNode.SelectSingleNode("BANKALLOCATIONS.LIST/TRANSACTIONTYPE").InnerText
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(10).Value = ChqNo
                                    End If
                                    cntrLdg_E = cntrLdg_E + 1
                                Next
                            Catch ex As Exception

                            End Try

                            Try
                                ' Accounting allocations inside inventory entries are listed the
                                ' same way, but without a bank transaction type, and they too have
                                ' their own Try.
                                Dim LegerNodes_AEI As XmlNodeList = mediaSummaryNode.SelectNodes("ALLINVENTORYENTRIES.LIST/ACCOUNTINGALLOCATIONS.LIST")
                                For Each LedgerNode_AEI As XmlNode In LegerNodes_AEI

                                    If cntrLdg_E = 0 Then
                                        Dim ledName_AEI As String = ""
                                        Dim Amt1_AEI As String = ""
                                        Try
                                            ledName_AEI = LedgerNode_AEI.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt1_AEI = LedgerNode_AEI.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = ledName_AEI
                                        If Amt1_AEI.Contains("-") Then
                                            If Amt1_AEI.Contains("=") Then
                                                Dim amtTemp() As String
                                                amtTemp = Amt1_AEI.Split("=")
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = Amt1_AEI.Replace("-", "")
                                            End If
                                        Else
                                            If Amt1_AEI.Contains("=") Then
                                                Dim amtTemp() As String
                                                amtTemp = Amt1_AEI.Split("=")
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                            Else
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = Amt1_AEI
                                            End If

                                        End If


                                    Else


                                        Try
                                            DGV_CashBankTransactions.Refresh()
                                            DGV_CashBankTransactions.ColumnCount = 11
                                        Catch ex As Exception

                                        End Try
                                        DGV_CashBankTransactions.Rows.Add()
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(0).Value = DtStr
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(2).Value = vchtypeName
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(3).Value = VchNo
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(6).Value = VchParty
                                        Dim ledName2_AEI As String = ""
                                        Dim Amt2_AEI As String = ""
                                        Try
                                            ledName2_AEI = LedgerNode_AEI.SelectSingleNode("LEDGERNAME").InnerText
                                            Amt2_AEI = LedgerNode_AEI.SelectSingleNode("AMOUNT").InnerText
                                        Catch ex As Exception
                                        End Try
                                        DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(1).Value = ledName2_AEI
                                        If Amt2_AEI.Contains("-") Then
                                            If Amt2_AEI.Contains("=") Then
                                                Dim amtTemp() As String
                                                amtTemp = Amt2_AEI.Split("=")
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = amtTemp(1).Replace("-₹ ", "")
                                            Else
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(4).Value = Amt2_AEI.Replace("-", "")
                                            End If
                                        Else
                                            If Amt2_AEI.Contains("=") Then
                                                Dim amtTemp() As String
                                                amtTemp = Amt2_AEI.Split("=")
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = amtTemp(1).Replace(" ₹ ", "")

                                            Else
                                                DGV_CashBankTransactions.Rows(DGV_CashBankTransactions.RowCount - 1).Cells(5).Value = Amt2_AEI
                                            End If

                                        End If

                                    End If
                                    cntrLdg_E = cntrLdg_E + 1
                                Next
                            Catch ex As Exception

                            End Try
                        End If
                    Next
                Catch ex As Exception

                End Try

                Try
                    ' After each ledger the whole grid is cleaned, including rows of earlier
                    ' ledgers, which a second pass leaves unchanged. Cell 4 loses every minus
                    ' sign, then both amount cells keep only digits and dots, so ' 1,250.50'
                    ' becomes '1250.50'. The sign survives only in which of the two cells holds
                    ' the amount. Decimals written by the payroll merge become text here.
                    For iCounter As Integer = 0 To DGV_CashBankTransactions.Rows.Count - 1
                        If DGV_CashBankTransactions.Rows(iCounter).Cells(4).Value IsNot Nothing Then
                            DGV_CashBankTransactions.Rows(iCounter).Cells(4).Value = DGV_CashBankTransactions.Rows(iCounter).Cells(4).Value.ToString().Replace("-", "")
                            Dim output4 As String
                            output4 = DGV_CashBankTransactions.Rows(iCounter).Cells(4).Value
                            If output4 <> Nothing Then
                                Dim input As String = output4
                                For Each item As Char In input
                                    Select Case item
                                        Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                        Case Else : output4 = output4.Replace(item, String.Empty)
                                    End Select

                                Next
                            End If
                            DGV_CashBankTransactions.Rows(iCounter).Cells(4).Value = output4
                        End If

                        If DGV_CashBankTransactions.Rows(iCounter).Cells(5).Value IsNot Nothing Then
                            Dim output5 As String
                            output5 = DGV_CashBankTransactions.Rows(iCounter).Cells(5).Value
                            If output5 <> Nothing Then
                                Dim input As String = output5
                                For Each item As Char In input
                                    Select Case item
                                        Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                        Case Else : output5 = output5.Replace(item, String.Empty)
                                    End Select

                                Next
                            End If
                            DGV_CashBankTransactions.Rows(iCounter).Cells(5).Value = output5
                        End If
                    Next
                Catch ex As Exception

                End Try
                DGV_CashBankTransactions.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_CashBankTransactions.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                GlobalVariable1.GFName = "CashBank_Transactions"

            Next
            ' GFName, the activity-log fields and ALgReintFld are all set before
            ' TCAAT_AddTo_Table(1) is called. Each Excel lookup has its own Try, so with no active
            ' workbook or sheet the field keeps its previous value.
            GlobalVariable1.GFName = "CashBank_Transactions"
            Try
                GlobalVariable1.GetCompanyName()

            Catch ex As Exception

            End Try
            GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName

            GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
            GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
            Try

                GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception

            End Try

            Try
                GlobalVariable1.ActivityLogWrkShtName = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception

            End Try
            GlobalVariable1.ALgReintFld = "Cash & Bank Transactions"
            GlobalVariable1.TCAAT_AddTo_Table(1)
            ' With no rows, a sheet is still added after the active one and named from
            ' ListOfSheetNames. No header row is written, and Org_ShtName is not set in this
            ' branch.
            If DGV_CashBankTransactions.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                Dim wsWorkSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim Str = "CashBankTrans_Vouchers"
                Try
                    Dim FileName As String = GlobalVariable1.ListOfSheetNames(Str)
                    SheetFileName = FileName
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & FileName
                Catch ex As Exception
                End Try

            Else

                ' The new sheet is added after the active one and becomes the active sheet, which
                ' the rest of the export writes to. If getting or applying the name fails, for
                ' example because a sheet of that name exists, the seconds of the current time are
                ' appended: SheetFileName X at second 7 gives Vch_X7. If ListOfSheetNames itself
                ' threw, SheetFileName keeps its earlier value.
                Dim wsWorkSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Try

                    Dim Str = "CashBankTrans_Vouchers"
                    Dim FileName As String = GlobalVariable1.ListOfSheetNames(Str)
                    SheetFileName = FileName
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & FileName
                    ' Org_ShtName holds the name without the Vch_ prefix. The duplicates sheet
                    ' takes this name later.
                    Org_ShtName = FileName

                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName & Now.Second
                    Org_ShtName = SheetFileName & Now.Second

                End Try
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets the grid's column header texts, one per column starting at A.
                For i As Integer = 0 To DGV_CashBankTransactions.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_CashBankTransactions.Columns(i).HeaderText.ToString()
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet

                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Rows reach Excel through the clipboard. The grid is copied without headers
                    ' as Unicode tab-separated text, placed on the system clipboard and pasted
                    ' from A2. The target ends at the column ConvertToLetter gives for the column
                    ' count and at row RowCount + 1, so 40 grid rows fill rows 2 to 41. Whatever
                    ' the user had on the clipboard is replaced and then cleared.
                    DGV_CashBankTransactions.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_CashBankTransactions.SelectAll()

                    Dim dataFromClipboard As String = TryCast(DGV_CashBankTransactions.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataFromClipboard, TextDataFormat.UnicodeText)
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_CashBankTransactions.ColumnCount) & (DGV_CashBankTransactions.RowCount + 1), misValue).Select()
                    .Paste()

                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)


                'Format Excel
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' Columns are autofitted here and again after the header row is formatted, before
                ' the width cap below.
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


                ' Any used column wider than 80 after autofit is capped at 80 and set to wrap
                ' text.
                For bx As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, bx + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, bx + 1).entirecolumn.WrapText = True

                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, bx + 1).select()
                Next
                Try
                    ' Columns A, D, E and F end up right-aligned. For column A this overrides the
                    ' left alignment set a few steps earlier.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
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

            End If

            Try

                ' Columns E and F hold grid cells 4 and 5, the two amount columns, and get the
                ' Comma style. This also runs when no rows were found, on the empty new sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Try
                ' The fallback file written for unparseable responses is removed once all ledgers
                ' are done.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            'Holds Column formatting of aggregated files
            Try

                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' A ledger with an empty response is skipped, so this reports no records only
                ' when the last response is empty and no rows were gathered.
                If response = Nothing AndAlso DGV_CashBankTransactions.RowCount = 0 Then

                    GlobalVariable1.EndProgressBar()

                    MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Closing the form and exiting here skips the duplicates step. Screen updating
                    ' is turned back on, but DisplayAlerts stays False.
                    Me.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any error not caught further in turns screen updating and alerts back on. Execution
            ' then continues with the steps below, which switch both off again.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim A2Value As String = Nothing
        ' Range A2 refers to the active sheet, the one just exported. If A2 holds the word Date,
        ' row 2 is deleted and the rows below shift up.
        A2Value = Globals.ThisAddIn.Application.Range("A2").Value

        If A2Value = "Date" Then
            Globals.ThisAddIn.Application.Rows("2:2").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").Select()
        End If

        ''Creates Duplicates
        MyBase.Dispose()
        Try
            ' GFName and s are set, and the query is stored in gREQryStr, before
            ' FrmResultsEarlyBinding is called. The query groups CashBank_Details rows by all
            ' eleven columns and takes First of each, so two rows equal in every column become one
            ' row.
            GlobalVariable1.GFName = "CashBank_Duplicates"
            GlobalVariable1.s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            GlobalVariable1.gREQryStr = "SELECT First([pf].[Date]) as [Date],First([pf].[Particulars]) as [Particulars],First([pf].[VchType]) as [VchType], First([pf].[VchNo]) as [VchNo],First([pf].[Debit]) as [Debit],First([pf].[Credit]) as [Credit],First([pf].[PartyLedgerName]) as [PartyLedgerName], First([pf].[Narration]) as [Narration],First([pf].[Parent]) as [Parent],First([pf].[PrimaryGroup]) as [PrimaryGroup],First([pf].[Trans_Type]) as [Trans_Type] FROM [CashBank_Details$] pf  Group By [pf].[Date],[pf].[Particulars],[pf].[VchType],[pf].[VchNo],[pf].[Debit],[pf].[Credit], [pf].[PartyLedgerName],[pf].[Narration],[pf].[Parent],[pf].[PrimaryGroup],[pf].[Trans_Type]"

            With (New FrmNavigate)
                ' LoadClassify and ExportToExcel run on this FrmNavigate instance only when
                ' FrmResultsEarlyBinding returns True. If cDs then holds no rows, the method ends
                ' with a message. That exit skips the sorting, column removal, filter and rename
                ' below, and leaves alerts and screen updating off.
                If GlobalVariable1.FrmResultsEarlyBinding() Then
                    If GlobalVariable1.cDs.Tables(0).Rows.Count = 0 Then
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    .LoadClassify()
                    .ExportToExcel()
                End If
                Try
                    ' The delete and the activation share one Try, so if the delete fails,
                    ' CashBank_Duplicates is not activated and the steps below work on whatever
                    ' sheet is active.
                    Globals.ThisAddIn.Application.Sheets(Org_ShtName).Delete

                    Globals.ThisAddIn.Application.Sheets("CashBank_Duplicates").Activate()
                Catch ex As Exception

                End Try
                Try
                    Dim LastRow As Integer = 0
                    ' The used range address, such as $A$1:$K$120, is split at the colon and its
                    ' dollar signs removed, which gives A1:K120 for the sort range. LastRow is the
                    ' used row count, 120 here when the range starts at row 1. A one-cell used
                    ' range has no colon, so Splits(1) throws and all formatting in this Try is
                    ' skipped.
                    LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim RNG As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                    Dim Splits() As String = RNG.Split(":")
                    Splits(1) = Splits(1).Replace("$", "")
                    Dim UsedRange As String = "A1:" & Splits(1) & ""
                    Globals.ThisAddIn.Application.Range(UsedRange).Select()
                    ' The sort keys are columns A, C and D, ascending, in that order of priority,
                    ' with row 1 kept as the header.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("CashBank_Duplicates").Sort.SortFields.Clear()
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("CashBank_Duplicates").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("CashBank_Duplicates").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("C2:C" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("CashBank_Duplicates").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("D2:D" & LastRow & ""), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                    With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("CashBank_Duplicates").Sort
                        .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & Splits(1) & ""))
                        .Header = Excel.XlYesNoGuess.xlYes
                        .MatchCase = False
                        .Orientation = Excel.Constants.xlBoth
                        .SortMethod = Excel.XlSortMethod.xlPinYin
                        .Apply()
                    End With
                    Globals.ThisAddIn.Application.Range("H1").Select()
                    ' Column H is set to a width of 80 with wrapped text before the Comma style is
                    ' applied to E and F.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()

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
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Range("A2").Select()
                    ' The duplicates sheet takes the name held in Org_ShtName. If this fails, for
                    ' example when the name is already in use, the outer Catch also skips the
                    ' column removal below.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Org_ShtName
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        ' Headers in columns 15 down to 1 are checked from right to left, so
                        ' deleting a column only shifts columns already examined. Columns headed
                        ' PrimaryGroup, Parent, Narration, PartyLedgerName or Trans_Type are
                        ' deleted.
                        For ij As Integer = 15 To 1 Step -1
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ij).Value = "PrimaryGroup" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ij).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If

                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ij).Value = "Parent" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ij).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ij).Value = "Narration" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ij).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ij).Value = "PartyLedgerName" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ij).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ij).Value = "Trans_Type" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ij).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Range("A2").Select()
                T_CAAT.ExtensionMethods.ExtensionMethods.DoubleBuffered(.DataGridView1, True)
            End With

        Catch ex As Exception

        End Try

        ''''Delete Columns (Employee/Cost Center Allocation)
        Del_EmpCol()
        Try
            ' A filter is added and A1 selected. Errors here are ignored, so the rename below
            ' still runs.
            GlobalVariable1.Add_Filter()
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception

        End Try

        ' If the name already exists, the sheet keeps its current name.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Name = "CashBankTransactions_Vch"
        Catch ex As Exception

        End Try
        ' The progress bar is stopped once more at the end. On this path DisplayAlerts and
        ' ScreenUpdating are left False.
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
