' Handles the OK button of the bank summary form in four stages. It builds a Tally XML export
' request for the "Bank Group Summary" report from the form's options, then sends it and cleans up
' the reply. It parses the reply into DGV_Display, copies that grid onto a new Excel worksheet and
' formats the sheet. The same checkbox and radio-button states drive every stage: the Yes/No
' static variables sent, which amount nodes are read for each ledger, which grid columns are
' filled and which sheet columns are deleted at the end. Results and log details pass through
' shared fields that are not declared in this method, such as RequestXML, gReSecFld, GFName and
' the ALgRe and ActivityLog fields. Excel screen updating and alerts are off for the whole run and
' are restored on every exit path.
Imports System.IO
Imports Newtonsoft.Json
Imports System.Drawing.Imaging
Imports System.Management
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports System.Xml
Imports System.Text.RegularExpressions
Partial Public Class Frm_BankSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method has no Finally block, so each early Exit Sub below restores Excel's
    ''' ScreenUpdating and DisplayAlerts itself. An Exit Sub also skips the final Del_EmpCol and
    ''' Add_Filter steps after the outer Try.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        Try
            ' Both switches stay off until an exit path turns them back on. Any new early return
            ' must restore them, or Excel is left frozen and silent.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False


            ' Only the date parts are compared, so the time of day in the pickers is ignored and
            ' equal start and end dates are accepted. This check runs before the progress bar
            ' starts, so its exit does not call EndProgressBar.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try
                ' From here on, every exit path calls EndProgressBar before returning.
                STartProgressBar()
                Dim TallyResponse As String = Nothing
                RequestXML = Nothing
                Dim strShowOpBal As String = Nothing
                Dim strShowClBal As String = Nothing
                Dim strShowTrans As String = Nothing
                Dim strShowAllAccs As String = Nothing
                Dim strShowNetTrans As String = Nothing

                ' Each checkbox becomes the literal "Yes" or "No" and is placed as-is in the
                ' STATICVARIABLES block of the request. The same checkboxes are read again later
                ' to choose XML nodes and sheet columns.
                If Me.Chk_ShowOpBal.Checked = True Then
                    strShowOpBal = "Yes"
                Else
                    strShowOpBal = "No"
                End If

                If Me.Chk_ShowClBal.Checked = True Then
                    strShowClBal = "Yes"
                Else
                    strShowClBal = "No"
                End If
                If Me.Chk_ShowTrans.Checked = True Then
                    strShowTrans = "Yes"
                Else
                    strShowTrans = "No"
                End If
                If Me.Chk_ShowNetTrans.Checked = True Then
                    strShowNetTrans = "Yes"
                Else
                    strShowNetTrans = "No"
                End If

                If Me.Chk_ShowAllAcs.Checked = True Then
                    strShowAllAccs = "Yes"
                Else
                    strShowAllAccs = "No"
                End If

                Try

                    ' The Tally gateway branch sends no period variables. Only the Custom branch
                    ' adds SVFROMDATE and SVTODATE from the pickers. If neither button is checked,
                    ' RequestXML stays Nothing.
                    If Rb_TallyGateway.Checked = True Then
                        If Rb_LedgerWise.Checked = True Then
                            ' Three report styles differ only in the two TDL SET lines.
                            ' Ledger-wise sends ExplodeFlag Yes and IsLedgerWise Yes. Grouped with
                            ' Details sends Yes and No. Grouped with Summary sends No and No.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Bank Group Summary</ID></HEADER>" & _
                                         "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & strShowOpBal & "</DSPShowOpening><DSPShowClosing>" & strShowClBal & "</DSPShowClosing><DSPShowTrans>" & strShowTrans & "</DSPShowTrans><DSPShowNett>" & strShowNetTrans & "</DSPShowNett><DSPShowAllAccounts>" & strShowAllAccs & "</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Bank Group Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC>" & _
                                         "</BODY></ENVELOPE>"
                        ElseIf Rb_Grouped.Checked = True Then
                            ' If Grouped is checked but neither Details nor Summary is, no request
                            ' text is built and RequestXML stays Nothing.
                            If Rb_Details.Checked = True Then
                                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Bank Group Summary</ID></HEADER>" & _
                                             "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & strShowOpBal & "</DSPShowOpening><DSPShowClosing>" & strShowClBal & "</DSPShowClosing><DSPShowTrans>" & strShowTrans & "</DSPShowTrans><DSPShowNett>" & strShowNetTrans & "</DSPShowNett><DSPShowAllAccounts>" & strShowAllAccs & "</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Bank Group Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC>" & _
                                             "</BODY></ENVELOPE>"
                            ElseIf Rb_Summary.Checked = True Then
                                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Bank Group Summary</ID></HEADER>" & _
                                             "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & strShowOpBal & "</DSPShowOpening><DSPShowClosing>" & strShowClBal & "</DSPShowClosing><DSPShowTrans>" & strShowTrans & "</DSPShowTrans><DSPShowNett>" & strShowNetTrans & "</DSPShowNett><DSPShowAllAccounts>" & strShowAllAccs & "</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Bank Group Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC>" & _
                                             "</BODY></ENVELOPE>"
                            End If
                        End If
                    ElseIf Rb_Custom.Checked = True Then
                        If Rb_LedgerWise.Checked = True Then
                            ' Dates are joined from integer parts with no zero padding, so the
                            ' text does not depend on the machine's culture settings. For example,
                            ' day 5 of month 3 becomes "5/3/" followed by the four-digit year.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Bank Group Summary</ID></HEADER>" & _
                                         "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & strShowOpBal & "</DSPShowOpening><DSPShowClosing>" & strShowClBal & "</DSPShowClosing><DSPShowTrans>" & strShowTrans & "</DSPShowTrans><DSPShowNett>" & strShowNetTrans & "</DSPShowNett><DSPShowAllAccounts>" & strShowAllAccs & "</DSPShowAllAccounts><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Bank Group Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC>" & _
                                         "</BODY></ENVELOPE>"
                        ElseIf Rb_Grouped.Checked = True Then
                            If Rb_Details.Checked = True Then
                                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Bank Group Summary</ID></HEADER>" & _
                                             "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & strShowOpBal & "</DSPShowOpening><DSPShowClosing>" & strShowClBal & "</DSPShowClosing><DSPShowTrans>" & strShowTrans & "</DSPShowTrans><DSPShowNett>" & strShowNetTrans & "</DSPShowNett><DSPShowAllAccounts>" & strShowAllAccs & "</DSPShowAllAccounts><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Bank Group Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC>" & _
                                             "</BODY></ENVELOPE>"
                            ElseIf Rb_Summary.Checked = True Then
                                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Bank Group Summary</ID></HEADER>" & _
                                             "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>" & strShowOpBal & "</DSPShowOpening><DSPShowClosing>" & strShowClBal & "</DSPShowClosing><DSPShowTrans>" & strShowTrans & "</DSPShowTrans><DSPShowNett>" & strShowNetTrans & "</DSPShowNett><DSPShowAllAccounts>" & strShowAllAccs & "</DSPShowAllAccounts><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Bank Group Summary" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC>" & _
                                             "</BODY></ENVELOPE>"
                            End If
                        End If
                    End If

                    ' The start picker's display text goes to gReMaxVal and the end picker's text
                    ' goes to gReMinVal. Both are shared fields, and the names are kept as they
                    ' stand.
                    gReMaxVal = Dtp_StartDate.Text : gReMinVal = Dtp_EndDate.Text
                    Try
                        ' The finished request text is copied into gReSecFld, which is later
                        ' stored as ALgReSecFld for the activity log.
                        gReSecFld = RequestXML
                    Catch ex As Exception

                    End Try
                    TallyResponse = Nothing
                    ' The response is cleared first, so a failed call inside this Try cannot leave
                    ' text from an earlier run in TallyResponse.
                    TallyResponse = Response_TallyRequest()
                    Try
                        ' Every question mark is removed from the raw reply before parsing,
                        ' including any inside ledger names. A Nothing reply throws here, the
                        ' error is swallowed, and the reply stays Nothing for the check below.
                        TallyResponse = TallyResponse.Replace("?", "")
                    Catch ex As Exception

                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try


                Catch ex As Exception
                    ' Any exception while building or sending the request ends the run here.
                    ' Cleanup happens in the same order as the other exits, and the message is
                    ' prefixed with "Error in Tally Connection: ".
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Exit Sub
                End Try
                Try
                    ' HttpReplace is called again on the success path after the request block,
                    ' whatever happened inside it.
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' In Visual Basic, comparing a String with = Nothing is also true for "". So both
                ' a null reply and an empty reply end the run silently, with no message.
                If TallyResponse = Nothing Then
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If
                Try
                    Dim output As String = TallyResponse
                    ' Removes encoded carriage returns, line feeds and &quot; entities from the
                    ' raw text before parsing. For example, "A&#13;&#10;B" becomes "AB", and
                    ' quotation marks disappear from ledger names. The CRLF pair is listed first
                    ' so it matches as one unit.
                    Dim objRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    ' The cleaned text replaces the reply only if the regex step succeeds. On an
                    ' exception the original text is kept.
                    output = objRegex.Replace(output, "")
                    TallyResponse = output

                Catch ex As Exception

                End Try

                Try
                    ' Character U+0005 is not allowed in an XML 1.0 document, so XmlDocument.Load
                    ' would reject the reply. Turning it into a space lets parsing continue.
                    TallyResponse = TallyResponse.Replace(ChrW(5), " ")
                Catch ex As Exception

                End Try

                Try
                    ' If this XmlDocument cannot be loaded, or the parsing below throws, the Catch
                    ' at the end of this block shows the message and exits the method.
                    Dim doc As New XmlDocument()
                    Try
                        ' The reply is parsed straight from memory first. If it is not
                        ' well-formed, the raw text goes to GetNewXMLFile, and the document is
                        ' then loaded from the fixed test_Db.XML path under pfFolderPath. The same
                        ' file is deleted near the end of a successful run.
                        doc.Load(New StringReader(TallyResponse))
                    Catch ex As Exception
                        GetNewXMLFile(TallyResponse)
                        doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End Try

                    ' These values are declared once, outside the loops, and the amounts are reset
                    ' for each ledger name. When an expected node is missing, SelectSingleNode
                    ' returns Nothing, the InnerText access throws, and the empty Catch swallows
                    ' it. A missing name keeps the previous ledger's name; a missing amount leaves
                    ' Nothing, so the later Contains or Replace throws inside its own Try and that
                    ' cell stays blank.
                    Dim strLedName As String = Nothing, strOpBal As String = Nothing, strTrans1 As String = Nothing, strTrans2 As String = Nothing, strClBal As String = Nothing, strgOpBal As String = Nothing, strgClBal As String = Nothing
                    ' The absolute path "/ENVELOPE" matches only the document root, and only when
                    ' the root is named ENVELOPE. The outer loop therefore runs once or not at
                    ' all, and a differently named root produces no rows.
                    Dim envelopeNodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                    For Each feedNod As XmlNode In envelopeNodes
                        ' gRcount holds the zero-based position of the current DSPACCNAME among
                        ' its siblings. It is what pairs each name with its amounts.
                        Dim gRcount As Integer = 0
                        ' Names and amounts come back as two separate sibling lists, DSPACCNAME
                        ' and DSPACCINFO, directly under the envelope. They are matched only by
                        ' their order.
                        Dim acRcount As XmlNodeList = feedNod.SelectNodes("DSPACCNAME")
                        For Each acNod As XmlNode In acRcount
                            ' Only the amounts are cleared for each name. strLedName is not reset,
                            ' so if a DSPDISPNAME node is missing, the row shows the previous
                            ' ledger's name.
                            strOpBal = Nothing : strTrans1 = Nothing : strTrans2 = Nothing : strClBal = Nothing : strgOpBal = Nothing : strgClBal = Nothing
                            Try
                                strLedName = acNod.SelectSingleNode("DSPDISPNAME").InnerText
                            Catch ex As Exception

                            End Try

                            Dim LRCount As Integer = 0
                            Dim feeNew As XmlNodeList = feedNod.SelectNodes("DSPACCINFO")
                            For Each feegroupNode As XmlNode In feeNew
                                If Rb_LedgerWise.Checked = True Then
                                    If gRcount <> LRCount Then
                                        LRCount += 1
                                        Continue For
                                    End If
                                    ' Which nodes are read depends on the checkboxes. Transactions
                                    ' plus net reads opening, net and closing amounts.
                                    ' Transactions alone reads opening, debit, credit and closing.
                                    ' Every other case, including net checked on its own, reads
                                    ' the opening and closing amounts already split into debit and
                                    ' credit.
                                    If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                        Try
                                            strOpBal = feegroupNode.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPNETTAMT/DSPNETTAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strClBal = feegroupNode.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    ElseIf Chk_ShowTrans.Checked = True Then
                                        Try
                                            strOpBal = feegroupNode.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans2 = feegroupNode.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strClBal = feegroupNode.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPOPDRAMT/DSPOPDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans2 = feegroupNode.SelectSingleNode("DSPOPCRAMT/DSPOPCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strgOpBal = feegroupNode.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strgClBal = feegroupNode.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    End If

                                    ' GFName later names the new worksheet and the activity-log
                                    ' entry. It takes the value from whichever branch ran last.
                                    GFName = "BankSummary_Ledgerwise"
                                    If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                        ' Each processed ledger adds exactly one grid row. The
                                        ' RowCount - 1 index in the writes below addresses the row
                                        ' just added.
                                        DGV_Display.Rows.Add()
                                        Try
                                            ' Column 0 always receives the ledger name, before any
                                            ' amount, so a row exists with its name even when
                                            ' every amount is missing.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            ' The sign chooses the column. For example, "-2500.00"
                                            ' goes to column 1 as "2500.00", while "2500.00" goes
                                            ' to column 2 unchanged. One side of each pair stays
                                            ' blank. A Nothing amount throws at Contains and
                                            ' leaves both cells blank.
                                            If strOpBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strOpBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strOpBal
                                            End If
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            ' The net amount follows the same sign rule, using
                                            ' columns 3 and 4 in place of 1 and 2.
                                            If strTrans1.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strTrans1.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strTrans1
                                            End If
                                        Catch ex As Exception

                                        End Try


                                        Try
                                            ' The closing balance also follows the sign rule,
                                            ' using columns 5 and 6.
                                            If strClBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strClBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strClBal
                                            End If
                                        Catch ex As Exception

                                        End Try

                                    ElseIf Chk_ShowTrans.Checked = True Then
                                        DGV_Display.Rows.Add()
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            If strOpBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strOpBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strOpBal
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            ' Debit and credit totals come from separate nodes, so
                                            ' each has a fixed column and only its minus sign is
                                            ' removed. No sign test chooses the column here.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strTrans1.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strTrans2.Replace("-", "")
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            If strClBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strClBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strClBal
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        DGV_Display.Rows.Add()
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            ' In this case the split opening amounts go to columns
                                            ' 1 and 2 and the split closing amounts to columns 5
                                            ' and 6. Columns 3 and 4 stay empty.
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strTrans1.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strTrans2.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strgOpBal.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strgClBal.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                ElseIf Rb_Grouped.Checked = True And Rb_Details.Checked = True Then
                                    If gRcount <> LRCount Then
                                        LRCount += 1
                                        Continue For
                                    End If
                                    If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                        Try
                                            strOpBal = feegroupNode.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPNETTAMT/DSPNETTAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strClBal = feegroupNode.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    ElseIf Chk_ShowTrans.Checked = True Then
                                        Try
                                            strOpBal = feegroupNode.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans2 = feegroupNode.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strClBal = feegroupNode.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPOPDRAMT/DSPOPDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans2 = feegroupNode.SelectSingleNode("DSPOPCRAMT/DSPOPCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strgOpBal = feegroupNode.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strgClBal = feegroupNode.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    End If


                                    ' This branch uses the same reads and layout as the
                                    ' ledger-wise branch. Only this sheet and log name differs.
                                    GFName = "BankSummary_GroupDetails"
                                    If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                        DGV_Display.Rows.Add()
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            If strOpBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strOpBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strOpBal
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            If strTrans1.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strTrans1.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strTrans1
                                            End If
                                        Catch ex As Exception

                                        End Try


                                        Try
                                            If strClBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strClBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strClBal
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    ElseIf Chk_ShowTrans.Checked = True Then
                                        DGV_Display.Rows.Add()
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            If strOpBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strOpBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strOpBal
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strTrans1.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strTrans2.Replace("-", "")
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            If strClBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strClBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strClBal
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        DGV_Display.Rows.Add()
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strTrans1.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strTrans2.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strgOpBal.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strgClBal.Replace("-", "")
                                        Catch ex As Exception

                                        End Try

                                    End If


                                ElseIf Rb_Grouped.Checked = True And Rb_Summary.Checked = True Then

                                    If gRcount <> LRCount Then
                                        LRCount += 1
                                        Continue For
                                    End If
                                    If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                        Try
                                            strOpBal = feegroupNode.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPNETTAMT/DSPNETTAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strClBal = feegroupNode.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    ElseIf Chk_ShowTrans.Checked = True Then
                                        Try
                                            strOpBal = feegroupNode.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans2 = feegroupNode.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strClBal = feegroupNode.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        Try
                                            strTrans1 = feegroupNode.SelectSingleNode("DSPOPDRAMT/DSPOPDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strTrans2 = feegroupNode.SelectSingleNode("DSPOPCRAMT/DSPOPCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strgOpBal = feegroupNode.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            strgClBal = feegroupNode.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText
                                        Catch ex As Exception

                                        End Try
                                    End If

                                    ' This branch again uses the same reads and layout. Only this
                                    ' name differs.
                                    GFName = "BankSummary_GroupSummary"
                                    If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                        DGV_Display.Rows.Add()
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            If strOpBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strOpBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strOpBal
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            If strTrans1.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strTrans1.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strTrans1
                                            End If
                                        Catch ex As Exception

                                        End Try


                                        Try
                                            If strClBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strClBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strClBal
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    ElseIf Chk_ShowTrans.Checked = True Then
                                        DGV_Display.Rows.Add()
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            If strOpBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strOpBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strOpBal
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strTrans1.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = strTrans2.Replace("-", "")
                                        Catch ex As Exception

                                        End Try

                                        Try
                                            If strClBal.Contains("-") Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strClBal.Replace("-", "")
                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strClBal
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        DGV_Display.Rows.Add()
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strLedName
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = strTrans1.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = strTrans2.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strgOpBal.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                        Try
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strgClBal.Replace("-", "")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                End If
                                ' Moving past the processed node makes LRCount greater than
                                ' gRcount, so every later DSPACCINFO for this name is skipped by
                                ' the check at the top of the loop.
                                LRCount += 1
                            Next
                            ' The next name is paired with the next DSPACCINFO position.
                            gRcount += 1
                        Next

                    Next


                Catch ex As Exception
                    ' Any parse error that escapes the inner Try blocks shows its message and ends
                    ' the run without building a sheet. Rows already added stay in the grid.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try
                ' The activity-log fields are filled and TCAAT_AddTo_Table(1) runs before the
                ' empty-grid check. So a run that finds no rows is still logged, with GFName
                ' possibly left from an earlier value.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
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
                ALgReintFld = "Bank Group Summary"
                TCAAT_AddTo_Table(1)

                ' When no rows were parsed, the user gets a message and no worksheet is created.
                If DGV_Display.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End If
                ' Passing the current active sheet as the After argument puts the new sheet to its
                ' right and makes it active. Every ActiveSheet call below targets this new sheet.
                Dim CPWkBk As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ShtName As String = GFName
                Try
                    ' The sheet name comes from ListOfSheetNames applied to GFName. If that fails,
                    ' Excel's default name for the new sheet is kept.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ShtName)
                Catch

                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try
                ' Row 1 gets one header per grid column, in grid order, taken from each column's
                ' HeaderText. The deletion loop below later matches these header texts.
                For i As Integer = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Me.DGV_Display.Columns(i).HeaderText.ToString
                Next
                Dim CPWkSht As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With CPWkSht
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Headers are already in row 1, so the copy leaves them out. The grid's text
                    ' clipboard content is tab-separated, one grid row per line, so pasting it
                    ' spreads the values across cells.
                    Me.DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()
                    Dim dataObj As String = TryCast(DGV_Display.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                    ' The user's clipboard is overwritten here and cleared after the paste, so
                    ' anything they had copied before is lost.
                    Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
                    ' The target runs from row 2 to row RowCount + 1 because row 1 holds the
                    ' headers. With 12 grid rows, the data fills rows 2 through 13.
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' Only this local reference is released. The formatting below reaches the same
                ' sheet again through Application.ActiveSheet.
                releaseObject1(CPWkSht)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes is set, so everything above it, the header
                ' row, stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

                ' Header centring here is later overridden: columns B to Z are set to right
                ' alignment, and then row 1 is set back to left.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' The loop bound is the used-range column count. Any column autofitted wider than
                ' 80 is capped at 80 and set to wrap text, so long ledger names wrap onto several
                ' lines. The loop variable is an Object, so i + 1 is evaluated late-bound.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next

                FreezeHeaderRow()

                Try
                    EmpCol()
                Catch ex As Exception

                End Try
                ' Comma number style is applied to columns B through G, one Try each, so one
                ' failure does not stop the others. This matches the six amount positions that
                ' follow the name in column A.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Selecting B2:Z2 and expanding it to entire columns right-aligns columns B
                    ' through Z, header cells included. That is why row 1 is reset to left
                    ' alignment right after.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    ' Screen updating is switched off again before the column deletions, in case a
                    ' helper called above turned it back on.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    ' Columns are scanned from 50 down to 1, so a deletion never shifts a column
                    ' that has not been checked yet. Columns beyond 50 are never examined.
                    Dim ColumnNo As Integer = 50
                    Dim ColTitle As Object

                    Do Until ColumnNo < 1
                        ' Opening-balance columns are removed when the opening option is off.
                        If Chk_ShowOpBal.Checked = False Then
                            ' Each header test re-reads the cell at ColumnNo, because a deletion
                            ' just before it moves the right-hand neighbour into that position.
                            ColTitle = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColumnNo)
                            If ColTitle.Value = "Op Dr" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                            ColTitle = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColumnNo)
                            If ColTitle.Value = "Op Cr" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If

                        End If

                        ' Closing-balance columns are removed when the closing option is off.
                        If Chk_ShowClBal.Checked = False Then
                            ColTitle = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColumnNo)
                            If ColTitle.Value = "Cls Dr" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If

                            ColTitle = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColumnNo)
                            If ColTitle.Value = "Cls Cr" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If

                        ' Transaction columns are removed only when both transaction options are
                        ' off. This matches the parsing branch that reads no transaction amounts.
                        If Chk_ShowTrans.Checked = False And Chk_ShowNetTrans.Checked = False Then
                            ColTitle = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColumnNo)
                            If ColTitle.Value = "Trans Dr" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If

                            ColTitle = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColumnNo)
                            If ColTitle.Value = "Trans Cr" Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnNo).Select()
                                Globals.ThisAddIn.Application.Selection.Delete()
                            End If
                        End If
                        ' The counter moves left once per pass, even after a deletion, so each
                        ' position is visited exactly once.
                        ColumnNo -= 1
                    Loop


                Catch ex As Exception

                End Try

                EndProgressBar()
                Try
                    ' The fallback XML file is removed if it exists, whether or not this run
                    ' created it.
                    If System.IO.File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                        System.IO.File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                    End If
                Catch ex As Exception

                End Try
                Try
                    ' Both calls share one Try, so if HormoniseColName throws,
                    ' HormoniseWorksheetName is skipped.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' The form is closed and disposed before the last statements run. Those
                ' statements, and the ones after the outer Try, touch only Excel through Globals.
                Me.Close()
                Me.Dispose()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Any other failure restores Excel and shows the message, but execution then
                ' continues past the outer Try. Del_EmpCol and Add_Filter therefore still act on
                ' whichever sheet is active at that point.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
        Catch ex As Exception

        End Try
        ' These steps run only when the main body finished or an exception was caught. Every Exit
        ' Sub above skips them.
        Del_EmpCol()
        Try
            ' The filter is added, and the selection moves to A1, only after the empty-column
            ' handling in Del_EmpCol.
            Add_Filter()
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception

        End Try
        ' Both settings are restored once more, because helpers called after the main body may
        ' have changed them.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
