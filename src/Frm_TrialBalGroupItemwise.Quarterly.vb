' Produces the quarterly trial balance sheet by way of the DataGridView DGV_Display2 rather than
' an array. The request names four fixed quarters of the year typed in Txt_StartYear; the reply
' from Response_TallyRequest is cleaned and parsed, and each DSPACCINFO node fills six cells of
' the row its account owns. A counter io cycles from 0 to 3 to pick the quarter and am picks the
' account name, so the order of nodes in the reply decides where each amount lands. Amounts stay
' as text in the grid and reach the sheet as clipboard text, pasted under a header row taken from
' the grid's column headers. Form state shared with the other breakups includes GFName,
' RequestXML, gReSecFld and the activity-log fields, and DGV_Display2 is only added to here, never
' cleared.
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Drawing
Imports System.Xml
Imports System.Management
Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Requests a four-quarter trial balance in one XML call and spreads each account's four
    ''' quarterly results across one grid row. It then copies the grid onto a new worksheet after
    ''' the active one and formats it. Early exits (bad dates, connection error, empty response,
    ''' unreadable XML, no rows) return before Me.Close, so the form stays open; the normal path and
    ''' the outer Catch both reach Me.Close.
    ''' </summary>
    Private Sub Quarterly()
        Try
            ' Screen updating stays off for the whole run, and each early exit below turns it back
            ' on before returning.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Every exit below calls EndProgressBar, so the bar started here is closed on each
            ' path.
            STartProgressBar()
            ' Only the date parts are compared, so the same day with different times passes.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The pickers only gate the run; the four quarters requested below come from
                ' Txt_StartYear, not from these dates.
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' ExecuteString carries the reply through each cleaning step below before it is
            ' parsed.
            Dim ExecuteString As String = Nothing
            ' Cleared so that, if no option below builds a request, gReSecFld receives Nothing
            ' rather than the text of an earlier run.
            RequestXML = Nothing
            Dim SOP As String = Nothing
            Dim SCL As String = Nothing
            Dim STR As String = Nothing
            Dim SNT As String = Nothing
            Dim SA As String = Nothing
            Dim PER As String = Nothing
            ' The request expects the literals "Yes" or "No" in the DSPShow variables, so each
            ' check box becomes one of those strings.
            If Chk_ShowOpBal.Checked = True Then
                SOP = "Yes"
            Else
                SOP = "No"
            End If
            If Chk_ShowClBal.Checked = True Then
                SCL = "Yes"
            Else
                SCL = "No"
            End If
            If Chk_ShowTrans.Checked = True Then
                STR = "Yes"
            Else
                STR = "No"
            End If
            If Chk_ShowNetTrans.Checked = True Then
                SNT = "Yes"
            Else
                SNT = "No"
            End If
            If Chk_ShowAllAcs.Checked = True Then
                SA = "Yes"
            Else
                SA = "No"
            End If
            If Chk_ShowPerc.Checked = True Then
                PER = "Yes"
            Else
                PER = "No"
            End If
            ' The quarters run April to March, so the last quarter falls in the following calendar
            ' year.
            Dim CurrentYear, NextYear As String
            CurrentYear = Nothing
            NextYear = Nothing
            ' The typed text goes into the first three quarters' dates unchanged; only NextYear
            ' passes through a numeric conversion.
            CurrentYear = Txt_StartYear.Text
            ' String + Integer makes VB convert the text to a number and add, so "2023" gives 2024
            ' for the January to March set. Non-numeric text in Txt_StartYear throws here, and the
            ' outer Catch reports it.
            NextYear = CurrentYear + 1
            ' Errors from building the request, storing it or calling Response_TallyRequest all
            ' reach the Catch below. Errors from the "?" removal and from HttpReplace are
            ' swallowed inside this block.
            Try
                ' The three requests are identical except for the two TDL flags: item-wise sends
                ' ExplodeFlag Yes and IsLedgerWise Yes, grouped detail sends Yes/No, and grouped
                ' summary sends No/No. The parsing below places results by position, so the order
                ' of the four REPEATSET blocks decides which column block each quarter lands in.
                If Rb_ItemWise.Checked = True Then
                    ' The quarter ends are fixed text and none falls in February, so no leap-year
                    ' day is needed; with "2023" the sets run from 1-Apr-2023 to 31-Mar-2024.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & SOP & "</DSPShowOpening><DSPShowClosing>" & SCL & "</DSPShowClosing><DSPShowTrans>" & STR & "</DSPShowTrans><DSPShowNett>" & SNT & "</DSPShowNett><DSPShowAllAccounts>" & SA & "</DSPShowAllAccounts></STATICVARIABLES><REPEATVARIABLES><REPEATSET><SVFROMDATE>1-Apr-" & CurrentYear & "</SVFROMDATE><SVTODATE>30-Jun-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Jul-" & CurrentYear & "</SVFROMDATE><SVTODATE>30-Sep-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Oct-" & CurrentYear & "</SVFROMDATE><SVTODATE>31-Dec-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Jan-" & NextYear & "</SVFROMDATE><SVTODATE>31-Mar-" & NextYear & "</SVTODATE></REPEATSET></REPEATVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""Yes""</ADD><ADD> SET: IsLedgerWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Grouped.Checked = True Then
                    ' If Rb_Grouped is checked with neither Rb_Details nor Rb_Summary, RequestXML
                    ' stays Nothing.
                    If Rb_Details.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & SOP & "</DSPShowOpening><DSPShowClosing>" & SCL & "</DSPShowClosing><DSPShowTrans>" & STR & "</DSPShowTrans><DSPShowNett>" & SNT & "</DSPShowNett><DSPShowAllAccounts>" & SA & "</DSPShowAllAccounts></STATICVARIABLES><REPEATVARIABLES><REPEATSET><SVFROMDATE>1-Apr-" & CurrentYear & "</SVFROMDATE><SVTODATE>30-Jun-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Jul-" & CurrentYear & "</SVFROMDATE><SVTODATE>30-Sep-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Oct-" & CurrentYear & "</SVFROMDATE><SVTODATE>31-Dec-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Jan-" & NextYear & "</SVFROMDATE><SVTODATE>31-Mar-" & NextYear & "</SVTODATE></REPEATSET></REPEATVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""Yes""</ADD><ADD> SET: IsLedgerWise :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Summary.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & SOP & "</DSPShowOpening><DSPShowClosing>" & SCL & "</DSPShowClosing><DSPShowTrans>" & STR & "</DSPShowTrans><DSPShowNett>" & SNT & "</DSPShowNett><DSPShowAllAccounts>" & SA & "</DSPShowAllAccounts></STATICVARIABLES><REPEATVARIABLES><REPEATSET><SVFROMDATE>1-Apr-" & CurrentYear & "</SVFROMDATE><SVTODATE>30-Jun-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Jul-" & CurrentYear & "</SVFROMDATE><SVTODATE>30-Sep-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Oct-" & CurrentYear & "</SVFROMDATE><SVTODATE>31-Dec-" & CurrentYear & "</SVTODATE></REPEATSET><REPEATSET><SVFROMDATE>1-Jan-" & NextYear & "</SVFROMDATE><SVTODATE>31-Mar-" & NextYear & "</SVTODATE></REPEATSET></REPEATVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: IsLedgerWise :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                End If
                Try
                    ' The request text is kept in gReSecFld so it can be copied into the
                    ' activity-log fields further down.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                ExecuteString = Nothing
                ExecuteString = Response_TallyRequest()
                Try
                    ' Every "?" is dropped from the response, including any inside account names.
                    ' A Nothing response throws here and is ignored.
                    ExecuteString = ExecuteString.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failure while building or sending the request ends the run here with a
                ' connection message.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' HttpReplace runs once more here, outside the connection Try, and its errors are
                ' ignored like those of the first call.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' For a String, "= Nothing" is also true for "", so both a missing and an empty
            ' response end the run here with no message.
            If ExecuteString = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Try
                Dim s As String = ExecuteString
                ' Removes encoded CR/LF and &quot; entities before parsing, so names and amounts
                ' come through without line breaks and double quotes are dropped from names.
                Dim reg As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", System.Text.RegularExpressions.RegexOptions.Compiled)
                ' With this pattern, "Cash&#13;&#10;Book" becomes "CashBook", and a name written
                ' as &quot;A&quot; becomes A.
                Dim res As String = reg.Replace(s, "")
                ExecuteString = res

            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, and XmlDocument.Load
                ' would reject the text if it stayed, so it becomes a space.
                ExecuteString = ExecuteString.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            ' Any error in parsing or in filling the grid ends the run through the Catch at the
            ' end of this block; the per-cell Try blocks keep a single missing value from reaching
            ' it.
            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    ' The response is parsed in memory first. Only if that throws is it passed to
                    ' GetNewXMLFile and reloaded from test_Db.XML under pfFolderPath; a second
                    ' failure goes to the outer Catch and ends the run with its message.
                    xmlDoc.Load(New StringReader(ExecuteString))
                Catch ex As Exception
                    GetNewXMLFile(ExecuteString)
                    ' The fallback reads from GlobalVariable1.pfFolderPath, the same path that is
                    ' deleted after a run that reaches the end.
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim xmlNode As XmlNode
                Dim xmlNode1 As XmlNodeList
                Dim xmlnode2 As XmlNodeList
                Dim ledger As String = Nothing

                ' alist holds the account names in document order, and alist(am) labels the am-th
                ' row this run adds.
                Dim alist As ArrayList = New ArrayList
                ' v1 to v7 hold the amount texts of one DSPACCINFO. v4 and v5 are debit and credit
                ' transactions in the transactions-only layout, but opening debit and credit when
                ' transactions are off; v6 and v7 are the closing debit and credit of that last
                ' layout.
                Dim v1 As String = Nothing
                Dim v2 As String = Nothing
                Dim v3 As String = Nothing
                Dim v4 As String = Nothing
                Dim v5 As String = Nothing
                Dim v6 As String = Nothing
                Dim v7 As String = Nothing
                Dim v8 As String = Nothing
                Dim v9 As String = Nothing

                ' This is an absolute path, so it yields at most the root element, and only when
                ' that root is named ENVELOPE. Any other root leaves no rows, and the run ends
                ' with "No Records meet the Criteria".
                xmlNode1 = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                ' The body runs at most once, for the root itself, so am and io start at 0 once
                ' per run.
                For Each xmlNode In xmlNode1
                    ' am indexes alist and advances once per grid row, which is once every four
                    ' DSPACCINFO nodes.
                    Dim am As Int32
                    am = 0
                    ' Names are collected first, in document order, and grid row k takes the k-th
                    ' name. A DSPACCNAME without DSPDISPNAME is skipped, which moves every later
                    ' name up one row.
                    xmlnode2 = xmlNode.SelectNodes("DSPACCNAME")
                    For Each yc As XmlNode In xmlnode2
                        Try
                            ledger = yc.SelectSingleNode("DSPDISPNAME").InnerText
                            alist.Add(yc.SelectSingleNode("DSPDISPNAME").InnerText)
                        Catch ex As Exception

                        End Try
                    Next
                    ' io is the quarter index 0 to 3 within the current account.
                    Dim io As Int32
                    io = 0
                    Dim xcn As XmlNodeList
                    ' Each account must have exactly four DSPACCINFO nodes, in quarter order, one
                    ' per REPEATSET. With 3 accounts there are 12 nodes, and node 5 (io back to 0,
                    ' am = 1) opens the second row.
                    xcn = xmlNode.SelectNodes("DSPACCINFO")
                    ' Nodes come in document order, so each account's four nodes must be adjacent
                    ' and in quarter order for io to match the quarter. For each node exactly one
                    ' of the three option branches below runs. When Rb_Grouped is checked with
                    ' neither sub-option, or no option is checked at all, none of them runs and
                    ' the node adds nothing.
                    For Each xp As XmlNode In xcn
                        ' Cleared for each node, so a value missing from this quarter does not
                        ' repeat the previous quarter's amount.
                        v1 = Nothing : v2 = Nothing : v3 = Nothing : v4 = Nothing
                        v5 = Nothing : v6 = Nothing : v7 = Nothing

                        ' The amounts read depend on the check boxes. With both transaction boxes:
                        ' opening, net and closing. With transactions only: opening, debit, credit
                        ' and closing. Otherwise: opening and closing debit and credit. A missing
                        ' element throws and is skipped, so that variable stays Nothing for this
                        ' node.
                        If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                            Try
                                ' The opening balance as signed text, for example "-1500.00"; the
                                ' sign is read later, when the cell is chosen.
                                v1 = xp.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ' The net transaction amount for the quarter, also signed.
                                v2 = xp.SelectSingleNode("DSPNETTAMT/DSPNETTAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try

                                ' The closing balance, signed like the opening.
                                v3 = xp.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText

                            Catch ex As Exception

                            End Try
                        ElseIf Chk_ShowTrans.Checked = True Then
                            Try
                                ' The same signed opening as in the net layout; the middle pair
                                ' now comes from separate debit and credit elements.
                                v1 = xp.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ' Debit transactions of the quarter.
                                v4 = xp.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ' Credit transactions of the quarter.
                                v5 = xp.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try

                                ' The signed closing balance, as in the net layout.
                                v3 = xp.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText

                            Catch ex As Exception

                            End Try
                        Else
                            ' This branch also covers Chk_ShowNetTrans checked without
                            ' Chk_ShowTrans.
                            Try
                                ' Opening debit and credit come from their own elements here, so
                                ' no sign decides the cell.
                                v4 = xp.SelectSingleNode("DSPOPDRAMT/DSPOPDRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                v5 = xp.SelectSingleNode("DSPOPCRAMT/DSPOPCRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ' Closing debit and credit also come from separate elements.
                                v6 = xp.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                v7 = xp.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                        End If
                        ' The three layouts fill the grid the same way. Only GFName differs, and
                        ' it later names the worksheet and the activity-log entry.
                        If Rb_ItemWise.Checked = True Then
                            ' Set on every node, always to the same value for a given option, and
                            ' it keeps that value after the loop.
                            GFName = "TB_Led_Quarterly"
                            ' Column map: cell 0 holds the name, and each quarter owns six cells
                            ' starting at 1 + 6 × io (opening pair, middle pair, closing pair).
                            ' Quarter io = 2 therefore uses cells 13 to 18, so the grid needs at
                            ' least 25 columns.
                            If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then

                                ' A row is added only for the first quarter; later quarters write
                                ' into the last row, so no other row may be added between io = 0
                                ' and io = 3.
                                If io = 0 Then
                                    ' The row is appended at the end, so RowCount - 1 addresses it
                                    ' for this node and the next three.
                                    DGV_Display2.Rows.Add()
                                    Try
                                        ' If there are fewer names than rows, alist(am) throws and
                                        ' the name cell is left blank, while the amounts are still
                                        ' written.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' A minus sign sends the amount to the first cell of the
                                        ' pair with the sign removed; otherwise it goes to the
                                        ' second cell. "-1500.00" puts "1500.00" in cell 1, while
                                        ' "2300.00" goes to cell 2. Replace removes every hyphen
                                        ' in the text, not only a leading one.
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v1
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        If v2.Contains("-") Then
                                            ' The net transaction amount goes to the middle pair,
                                            ' split by sign the same way (cells 3 and 4 for the
                                            ' first quarter).
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' The closing pair is cells 5 and 6: "-820.50" writes
                                        ' "820.50" into cell 5, and a positive closing goes to
                                        ' cell 6.
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    ' The name index advances only when a row is created, which
                                    ' keeps am aligned with grid rows.
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter (1 Jul to 30 Sep): the first-quarter cells
                                    ' plus 6, so the opening is in 7 and 8, the net in 9 and 10,
                                    ' and the closing in 11 and 12.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter (1 Oct to 31 Dec): opening in 13 and 14, net
                                    ' in 15 and 16, closing in 17 and 18.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(15).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(16).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter (1 Jan to 31 Mar of NextYear): opening in 19
                                    ' and 20, net in 21 and 22, closing in 23 and 24, the last
                                    ' cells of the row.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(21).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(22).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                                ' Wrapping at 4 ties one grid row to exactly four nodes. A
                                ' different number of REPEATSET blocks needs this limit and the
                                ' column map changed together.
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            ElseIf Chk_ShowTrans.Checked = True Then
                                ' Transactions without net: the opening and closing keep the sign
                                ' test, while the middle pair takes the debit and credit as they
                                ' are. As before, only the first node of an account creates a row.
                                If io = 0 Then
                                    DGV_Display2.Rows.Add()
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Debit and credit go into fixed cells with no sign test;
                                        ' any hyphen is simply removed.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    ' A missing DSPCRAMT leaves v5 as Nothing; Replace then
                                    ' throws, and cell 4 stays empty.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    ' Incremented only here, once per account row, in whichever
                                    ' layout is used.
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter: opening in 7 and 8, debit in 9, credit in
                                    ' 10, closing in 11 and 12.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter: opening in 13 and 14, debit in 15, credit in
                                    ' 16, closing in 17 and 18.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(15).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(16).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter: opening in 19 and 20, debit in 21, credit in
                                    ' 22, closing in 23 and 24.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(21).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(22).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            Else
                                ' The row opens on the first quarter as in the other layouts, and
                                ' the four sides come from v4 to v7 without any sign test.
                                If io = 0 Then
                                    DGV_Display2.Rows.Add()
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    ' Only the opening and closing pairs are filled here (cells 1
                                    ' to 2 and 5 to 6 for the first quarter), and the middle pair
                                    ' stays empty.
                                    Try
                                        ' Opening debit goes to cell 1 and opening credit to cell
                                        ' 2, the same cells the signed layouts use for a negative
                                        ' and a positive opening.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Closing debit and credit take cells 5 and 6.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter: cells 7, 8, 11 and 12; cells 9 and 10 stay
                                    ' empty.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter: cells 13, 14, 17 and 18; cells 15 and 16 stay
                                    ' empty.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter: cells 19, 20, 23 and 24; cells 21 and 22
                                    ' stay empty.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                End If
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            End If
                        ElseIf Rb_Grouped.Checked = True And Rb_Details.Checked = True Then
                            ' Same cell layout and quarter cycling as the item-wise branch; only
                            ' GFName changes.
                            GFName = "TB_GrpDet_Quarterly"
                            ' This branch is tested only when Rb_ItemWise is off, so item-wise
                            ' takes precedence if both are set. With net transactions on, each
                            ' group row takes the signed opening, net and closing of every
                            ' quarter.
                            If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                If io = 0 Then
                                    ' A group row starts at io = 0 and is completed by the three
                                    ' nodes that follow.
                                    DGV_Display2.Rows.Add()
                                    Try
                                        ' Group names come from the same alist, indexed by am.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    ' am moves to the next group name only when a row is made.
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter of the group: cells 7 to 12.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter: cells 13 to 18.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(15).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(16).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter: cells 19 to 24.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(21).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(22).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                                ' After the fourth node io returns to 0, so the next DSPACCINFO
                                ' opens a new group row.
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            ElseIf Chk_ShowTrans.Checked = True Then
                                ' Grouped detail with transactions but not net: signed opening and
                                ' closing, with the debit and credit as they are in between.
                                If io = 0 Then
                                    DGV_Display2.Rows.Add()
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Debit and credit transactions land in cells 3 and 4 for
                                        ' the first quarter.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter: 7 and 8, then 9, 10, then 11 and 12.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter: 13 and 14, then 15, 16, then 17 and 18.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(15).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(16).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter: 19 and 20, then 21, 22, then 23 and 24.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(21).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(22).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            Else
                                ' Grouped detail with balances only; the middle pair of every
                                ' quarter stays empty.
                                If io = 0 Then
                                    DGV_Display2.Rows.Add()
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Opening debit and credit go to cells 1 and 2.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Closing debit and credit go to cells 5 and 6.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter: cells 7, 8, 11 and 12.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter: cells 13, 14, 17 and 18.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter: cells 19, 20, 23 and 24.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                End If
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            End If
                        ElseIf Rb_Grouped.Checked = True And Rb_Summary.Checked = True Then
                            ' Same cell layout and quarter cycling as the item-wise branch; only
                            ' GFName changes.
                            GFName = "TB_GrpSum_Quarterly"
                            ' Summary groups with net transactions use the same cells as the
                            ' item-wise net layout.
                            If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                If io = 0 Then
                                    ' One row per group, created at the first quarter.
                                    DGV_Display2.Rows.Add()
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    ' The group-name index moves on only with a new row.
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter: cells 7 to 12.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter: cells 13 to 18.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(15).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(16).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter: cells 19 to 24.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v2.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(21).Value = v2.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(22).Value = v2
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                                ' io wraps at four here, as in the other branches.
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            ElseIf Chk_ShowTrans.Checked = True Then
                                ' Summary groups with transactions but not net.
                                If io = 0 Then
                                    DGV_Display2.Rows.Add()
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Debit transactions go to cell 3, and credit transactions
                                        ' to cell 4 just below.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(3).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(4).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter: 7 and 8, then 9, 10, then 11 and 12.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(9).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(10).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter: 13 and 14, then 15, 16, then 17 and 18.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(15).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(16).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter: 19 and 20, then 21, 22, then 23 and 24.
                                    Try
                                        If v1.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v1.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v1
                                        End If

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(21).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(22).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If v3.Contains("-") Then
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v3.Replace("-", "")
                                        Else
                                            DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v3
                                        End If

                                    Catch ex As Exception

                                    End Try
                                End If
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            Else
                                ' Summary groups with balances only.
                                If io = 0 Then
                                    DGV_Display2.Rows.Add()
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(0).Value = alist(am)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Opening debit and credit go to cells 1 and 2.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(1).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(2).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Closing debit and credit go to cells 5 and 6.
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(5).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(6).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    am += 1
                                ElseIf io = 1 Then
                                    ' Second quarter: cells 7, 8, 11 and 12.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(7).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(8).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(11).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(12).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 2 Then
                                    ' Third quarter: cells 13, 14, 17 and 18.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(13).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(14).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(17).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(18).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                ElseIf io = 3 Then
                                    ' Fourth quarter: cells 19, 20, 23 and 24.
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(19).Value = v4.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(20).Value = v5.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(23).Value = v6.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display2.Rows(DGV_Display2.RowCount - 1).Cells(24).Value = v7.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                End If
                                io = io + 1
                                If io = 4 Then
                                    io = 0
                                End If
                            End If
                        End If
                    Next

                Next

            Catch ex As Exception
                ' A parse failure stops the run before anything is logged or written to a sheet.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Errors from the company-name lookup are ignored, and the log fields are set
                ' regardless.
                GetCompanyName()
            Catch ex As Exception

            End Try
            ' GFName is set only inside the node loop, so a reply with no DSPACCINFO leaves it at
            ' whatever value it had before, and both the log and the sheet name use that value.
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            ' Read before the new sheet is added, so the log records the workbook and sheet that
            ' were active when the run started.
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
            ' Marks the entry as a period-wise run, the same value the monthly breakup writes.
            ALgReintFld = "Period-wise"

            ' The log entry is written before the empty-grid check, so runs that find no records
            ' are logged too.
            TCAAT_AddTo_Table(1)

            ' An empty grid ends the run before a worksheet is added, so no blank sheet is left
            ' behind.
            If DGV_Display2.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Passing the After argument inserts the new sheet right after the active one and
            ' makes it active. Every ActiveSheet reference below means this new sheet.
            Dim xlapp As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets _
            .Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' The sheet is named after GFName, for example "TB_Led_Quarterly" for item-wise,
            ' passed through ListOfSheetNames.
            Dim ShtName As String = GFName

            Try

                Dim WorkSheetName As String = Nothing
                WorkSheetName = ListOfSheetNames(ShtName)
                ' If the name cannot be set, the error is ignored and the sheet keeps Excel's
                ' default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = WorkSheetName
            Catch ex As Exception

            End Try
            Try
                ' Errors from Delimiters are ignored, and the paste goes ahead.
                Delimiters()

            Catch ex As Exception

            End Try
            Dim index As Int32
            index = 0
            ' Headers are written separately into row 1, which is why the clipboard copy below
            ' leaves out header text.
            For index = 0 To DGV_Display2.Columns.Count - 1
                ' The grid's header texts fill row 1 from left to right, so a 25-column grid fills
                ' cells (1, 1) to (1, 25).
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, index + 1) = DGV_Display2.Columns(index).HeaderText.ToString
            Next
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' Missing.Value stands in for the omitted second argument of Range.
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                ' Row 1 is made bold before the paste.
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid is copied as Unicode text through the Windows clipboard, replacing
                ' whatever the user had there, and the clipboard is cleared afterwards.
                DGV_Display2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' GetClipboardContent covers only selected cells, so every cell is selected first.
                DGV_Display2.SelectAll() 'Mark all Cells in DataGridView
                ' TryCast gives Nothing instead of throwing if the data is not a string.
                Dim ClipboardText As String = TryCast(DGV_Display2.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' SetText throws on a Nothing text, and the outer Catch would then report it.
                Windows.Forms.Clipboard.SetText(ClipboardText, TextDataFormat.UnicodeText)
                ' The paste starts at row 2 and ends at RowCount + 1 because row 1 holds the
                ' headers, so 10 grid rows land in sheet rows 2 to 11.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display2.ColumnCount) & DGV_Display2.RowCount + 1, misValue).Select()
                ' Paste places the text starting at the selected cell A2.
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(xlWorkSheet)

            ' Tab colour index 33 matches the one the monthly and trend-line sheets use.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            ' Everything starts left-aligned; column A, row 1 and the amount columns are adjusted
            ' afterwards.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            'Freeze Panes
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, freezing panes keeps row 1 fixed in the active window.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Autofit runs again after the header font and alignment change, before the widths are
            ' capped.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' Any column wider than 80 after autofit is capped at 80 and wrapped, so long account
            ' names cannot widen the sheet without limit.
            For value = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' Each column is selected so that Selection.ColumnWidth reads its width, and the
                ' loop ends with the last header cell selected.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, value + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, value + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, value + 1).select
            Next
            FreezeHeaderRow()
            Try
                EmpCol()
            Catch ex As Exception

            End Try
            Try
                ' QuarterlyAcc runs PeriodWiseAcc, which starts by recording the active sheet's
                ' name, so the new sheet must still be active here.
                QuarterlyAcc()
            Catch ex As Exception

            End Try
            ' Cell A1 is selected again after the parent and group lookup.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Column A holds the names and is left-aligned as a whole column.
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Column A (names) is left-aligned and B through Z right-aligned; grid cells 1 to
                ' 24 land in B through Y, inside that range.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try
            ' This runs last so the header row ends left-aligned, overriding the centering and the
            ' column-wide right alignment set above.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' The file written by the fallback parse is removed only on this path.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the active sheet's data region, which is the new
                ' sheet.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' Errors from either Hormonise call are ignored, and the run still reaches
                ' Me.Close.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            ' The run ends with A1 selected on the new sheet.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Errors from the sheet-building steps land here, and control then falls through to
            ' Me.Close.
            EndProgressBar()
            ' Screen updating and alerts are both turned back on before the message.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
        ' Reached only when no early Exit Sub ran.
        Me.Close()
    End Sub

End Class
