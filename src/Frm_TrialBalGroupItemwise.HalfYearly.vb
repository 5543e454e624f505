' Exports one financial year's trial balance, split into two half-years, into a new Excel
' worksheet. HalfYearly builds an XML export request from the form's options and stores it in
' GlobalVariable1.RequestXML, then fetches the reply through Response_TallyRequest. The reply is
' cleaned, parsed, and paired by position into rows of DGV_Display1. After an activity log entry
' is written, the grid is copied through the clipboard into a worksheet added after the active
' one, and helper routines then format, filter and rename that sheet. The shared GlobalVariable1
' carries the request, the sheet key GFName and the log fields between these steps, so RequestXML
' must be set before the request call and GFName before the sheet is named.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Mixpanel
Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a two-period trial balance request for the financial year typed in Txt_StartYear. It
    ''' parses the reply into DGV_Display1, with one row per account and one column block per
    ''' half-year, then writes the grid to a new worksheet. The form closes on success or after an
    ''' unexpected error, but stays open after the early Return and Exit Sub paths.
    ''' </summary>
    Private Sub HalfYearly()
        ' Everything down to the last catch runs inside this Try. Any exception that no inner Try
        ' handles lands in the final catch, which restores screen updating and alerts, shows the
        ' message, and lets Me.Close run.
        Try
            ' Screen updates and Excel prompts are switched off while the sheet is built.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' With alerts off, Excel raises no confirmation dialogs for the sheet operations later
            ' in the method, so the run does not pause waiting for the user.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The progress bar started here is ended by EndProgressBar on these paths: connection
            ' error, empty reply, parse error, no records, success, and the final catch.
            GlobalVariable1.STartProgressBar()
            ' Only the date pickers are compared here; the periods actually requested come from
            ' Txt_StartYear.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                ' Comparing the .Date parts drops the time of day, so two pickers set to the same
                ' day pass this check whatever their times.
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' Despite its name, strRequest later holds the reply text, first raw and then cleaned,
            ' and it is the only input to the XML load further down.
            Dim strRequest As String = Nothing
            ' Clearing the shared request first means a run with no layout selected never resends
            ' the request left over from an earlier run.
            GlobalVariable1.RequestXML = Nothing
            ' Each of these starts as Nothing, but every If block below sets its variable to "Yes"
            ' or "No" in both branches, so none reaches the request as Nothing.
            Dim strShowOp As String = Nothing
            Dim strShowCl As String = Nothing
            Dim strShowTran As String = Nothing
            Dim strShowNetTran As String = Nothing
            Dim strShowAllAc As String = Nothing
            Dim strShowPercent As String = Nothing
            ' These Yes/No strings go unchanged into the DSPShow static variables of the request.
            If Chk_ShowOpBal.Checked = True Then
                strShowOp = "Yes"
            Else
                strShowOp = "No"
            End If
            If Chk_ShowClBal.Checked = True Then
                strShowCl = "Yes"
            Else
                strShowCl = "No"
            End If
            If Chk_ShowTrans.Checked = True Then
                strShowTran = "Yes"
            Else
                strShowTran = "No"
            End If
            If Chk_ShowNetTrans.Checked = True Then
                strShowNetTran = "Yes"
            Else
                strShowNetTran = "No"
            End If
            If Chk_ShowAllAcs.Checked = True Then
                strShowAllAc = "Yes"
            Else
                strShowAllAc = "No"
            End If
            If Chk_ShowPerc.Checked = True Then
                strShowPercent = "Yes"
            Else
                strShowPercent = "No"
            End If

            ' These hold only year text. The day and month are joined on while the request string
            ' is built.
            Dim StartDate As String = Nothing
            Dim EndDate As String = Nothing

            ' The text goes into the request exactly as typed, with nothing trimmed or validated
            ' apart from the numeric conversion in the next statement.
            StartDate = Txt_StartYear.Text
            ' VB turns the year text into a number for the addition and back into text on
            ' assignment, so "2023" gives "2024". This relies on Option Strict Off. A non-numeric
            ' year throws here and is reported by the outer catch.
            EndDate = StartDate + 1

            '/****** To Open Tally Connection ******/
            Try
                ' Each request asks for the same report twice through two REPEATSETs: 1-Apr to
                ' 30-Sep of the start year, then 1-Oct to 31-Mar of the next. For 2023 that is
                ' 1-Apr-2023 to 30-Sep-2023 and 1-Oct-2023 to 31-Mar-2024. The pairing of entries
                ' in the grid fill relies on this order. The three variants differ only in
                ' ExplodeFlag and IsLedgerWise: item-wise Yes/Yes, grouped details Yes/No, grouped
                ' summary No/No. If neither layout radio button is checked, RequestXML stays
                ' Nothing.
                If Rb_ItemWise.Checked = True Then
                    ' The DSPShow values sit in STATICVARIABLES, so they apply to both periods
                    ' alike. Only the from and to dates differ between the two REPEATSET blocks.
                    GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                "<HEADER>" &
                                "<VERSION>1</VERSION>" &
                                "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                "<TYPE>Data</TYPE>" &
                                "<ID>Trial Balance</ID>" &
                                "</HEADER>" &
                                "<BODY>" &
                                "<DESC>" &
                                "<STATICVARIABLES>" &
                                "<SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT>" &
                                "<DSPShowOpening>" & strShowOp & "</DSPShowOpening>" &
                                "<DSPShowClosing>" & strShowCl & "</DSPShowClosing>" &
                                "<DSPShowTrans>" & strShowTran & "</DSPShowTrans>" &
                                "<DSPShowNett>" & strShowNetTran & "</DSPShowNett>" &
                                "<DSPShowAllAccounts>" & strShowAllAc & "</DSPShowAllAccounts>" &
                                "</STATICVARIABLES>" &
                                "<REPEATVARIABLES>" &
                                "<REPEATSET>" &
                                "<SVFROMDATE>" & "1-Apr-" & StartDate & "</SVFROMDATE>" &
                                "<SVTODATE>" & "30-Sep-" & StartDate & "</SVTODATE>" &
                                "</REPEATSET>" &
                                "<REPEATSET>" &
                                "<SVFROMDATE>" & "1-Oct-" & StartDate & "</SVFROMDATE>" &
                                "<SVTODATE>" & "31-Mar-" & EndDate & "</SVTODATE>" &
                                "</REPEATSET>" &
                                "</REPEATVARIABLES>" &
                                "<TDL>" &
                                "<TDLMESSAGE>" &
                                "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" &
                                "<ADD> SET: ExplodeFlag :""Yes""</ADD>" &
                                "<ADD> SET: IsLedgerWise :""Yes""</ADD>" &
                                "</REPORT>" &
                                "</TDLMESSAGE>" &
                                "</TDL>" &
                                "</DESC>" &
                                "</BODY>" &
                                "</ENVELOPE>"
                ElseIf Rb_Grouped.Checked = True Then
                    ' Rb_Details and Rb_Summary are consulted only when Rb_Grouped is checked.
                    ' With Rb_Grouped checked but neither of them, no string is assigned and
                    ' RequestXML stays Nothing.
                    If Rb_Details.Checked = True Then
                        ' Grouped details keeps ExplodeFlag at Yes but sends IsLedgerWise as No.
                        ' The rest matches the item-wise string character for character, so an
                        ' edit to the shared parts must be copied into all three strings.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                 "<HEADER>" &
                                 "<VERSION>1</VERSION>" &
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                 "<TYPE>Data</TYPE>" &
                                 "<ID>Trial Balance</ID>" &
                                 "</HEADER>" &
                                 "<BODY>" &
                                 "<DESC>" &
                                 "<STATICVARIABLES>" &
                                 "<SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT>" &
                                 "<DSPShowOpening>" & strShowOp & "</DSPShowOpening>" &
                                 "<DSPShowClosing>" & strShowCl & "</DSPShowClosing>" &
                                 "<DSPShowTrans>" & strShowTran & "</DSPShowTrans>" &
                                 "<DSPShowNett>" & strShowNetTran & "</DSPShowNett>" &
                                 "<DSPShowAllAccounts>" & strShowAllAc & "</DSPShowAllAccounts>" &
                                 "</STATICVARIABLES>" &
                                 "<REPEATVARIABLES>" &
                                 "<REPEATSET>" &
                                 "<SVFROMDATE>" & "1-Apr-" & StartDate & "</SVFROMDATE>" &
                                 "<SVTODATE>" & "30-Sep-" & StartDate & "</SVTODATE>" &
                                 "</REPEATSET>" &
                                 "<REPEATSET>" &
                                 "<SVFROMDATE>" & "1-Oct-" & StartDate & "</SVFROMDATE>" &
                                 "<SVTODATE>" & "31-Mar-" & EndDate & "</SVTODATE>" &
                                 "</REPEATSET>" &
                                 "</REPEATVARIABLES>" &
                                 "<TDL>" &
                                 "<TDLMESSAGE>" &
                                 "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" &
                                 "<ADD> SET: ExplodeFlag :""Yes""</ADD>" &
                                 "<ADD> SET: IsLedgerWise :""No""</ADD>" &
                                 "</REPORT>" &
                                 "</TDLMESSAGE>" &
                                 "</TDL>" &
                                 "</DESC>" &
                                 "</BODY>" &
                                 "</ENVELOPE>"
                    ElseIf Rb_Summary.Checked = True Then
                        ' Grouped summary sets both SET values to No. Its reply is still read into
                        ' the same thirteen-column layout as the other two variants.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                 "<HEADER>" &
                                 "<VERSION>1</VERSION>" &
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                 "<TYPE>Data</TYPE>" &
                                 "<ID>Trial Balance</ID>" &
                                 "</HEADER>" &
                                 "<BODY>" &
                                 "<DESC>" &
                                 "<STATICVARIABLES>" &
                                 "<SVEXPORTFORMAT>" & "$$SysName:XML" & "</SVEXPORTFORMAT>" &
                                 "<DSPShowOpening>" & strShowOp & "</DSPShowOpening>" &
                                 "<DSPShowClosing>" & strShowCl & "</DSPShowClosing>" &
                                 "<DSPShowTrans>" & strShowTran & "</DSPShowTrans>" &
                                 "<DSPShowNett>" & strShowNetTran & "</DSPShowNett>" &
                                 "<DSPShowAllAccounts>" & strShowAllAc & "</DSPShowAllAccounts>" &
                                 "</STATICVARIABLES>" &
                                 "<REPEATVARIABLES>" &
                                 "<REPEATSET>" &
                                 "<SVFROMDATE>" & "1-Apr-" & StartDate & "</SVFROMDATE>" &
                                 "<SVTODATE>" & "30-Sep-" & StartDate & "</SVTODATE>" &
                                 "</REPEATSET>" &
                                 "<REPEATSET>" &
                                 "<SVFROMDATE>" & "1-Oct-" & StartDate & "</SVFROMDATE>" &
                                 "<SVTODATE>" & "31-Mar-" & EndDate & "</SVTODATE>" &
                                 "</REPEATSET>" &
                                 "</REPEATVARIABLES>" &
                                 "<TDL>" &
                                 "<TDLMESSAGE>" &
                                 "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" &
                                 "<ADD> SET: ExplodeFlag :""No""</ADD>" &
                                 "<ADD> SET: IsLedgerWise :""No""</ADD>" &
                                 "</REPORT>" &
                                 "</TDLMESSAGE>" &
                                 "</TDL>" &
                                 "</DESC>" &
                                 "</BODY>" &
                                 "</ENVELOPE>"
                    End If
                End If
                Try
                    ' Keeps a copy of the request for the activity log, where it becomes
                    ' ALgReSecFld.
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception

                End Try
                ' If Response_TallyRequest throws, control jumps to the connection catch below,
                ' and strRequest is never read.
                strRequest = Nothing
                ' Called with no argument once RequestXML holds the request. Keep this order if
                ' the request building moves.
                strRequest = GlobalVariable1.Response_TallyRequest()

                'If error in connnetion
                Try
                    ' Every "?" in the reply is stripped, including any inside names. If the call
                    ' returned Nothing, the exception is swallowed and the Nothing check below
                    ' ends the run.
                    strRequest = strRequest.Replace("?", "")
                Catch ex As Exception

                End Try
                'End Error handling in connection

                Try

                    ' HttpReplace is called here inside the connection block and again just after
                    ' it. Errors from either call are ignored.
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On a connection error, the progress bar is ended and screen updating turned back
                ' on. The method then returns with the form still open.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The message carries a connection prefix, so the user can tell this failure apart
                ' from a parse failure, which shows the bare exception text.
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try

                ' This second call runs on every path that gets past the connection block,
                ' including one where strRequest is Nothing.
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try
            ' With no reply, the run stops without a message and the form stays open.
            If strRequest = Nothing Then
                ' VB's string = treats Nothing and "" as equal, so an empty reply also ends the
                ' run here.
                GlobalVariable1.EndProgressBar()
                Return
            End If
            'To fill the grid from Xml
            Try
                ' If any step of this cleaning throws, strRequest keeps the uncleaned text and
                ' parsing still goes ahead.
                Dim Stcr_ As String = strRequest
                ' Encoded CR/LF and &quot; entities are removed from the raw text before parsing.
                ' Names split over lines are joined, and quote characters disappear from values.
                Dim rgx_ As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim resultString_ As String
                ' The alternation lists the two-entity CR LF form first, so such a pair is removed
                ' as one match. A lone &#10; or &#13; is removed on its own as well.
                resultString_ = rgx_.Replace(Stcr_, "")
                strRequest = resultString_
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument.Load
                ' would reject the text. It becomes a space instead.
                strRequest = strRequest.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try

                ' doc is the only parse result used below. The direct load and the fallback file
                ' load both fill this same object.
                Dim doc As XmlDocument = New XmlDocument
                ' No external entities or DTDs are resolved while loading.
                doc.XmlResolver = Nothing
                Try
                    ' If the text does not parse, GetNewXMLFile is given the reply and test_Db.XML
                    ' under pfFolderPath is loaded instead; that file is deleted near the end. If
                    ' this second load fails, the error goes to the grid-fill catch, which shows
                    ' the message and stops.
                    doc.Load(New System.IO.StringReader(strRequest))
                Catch ex As Exception
                    ' The fallback receives the cleaned text, the same string the direct load just
                    ' rejected.
                    GetNewXMLFile(strRequest)
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim DateValues As String = Nothing
                Dim AccName As String = Nothing
                Dim GroupName As String = Nothing
                ' This selects the root ENVELOPE, so the loop runs at most once and both counters
                ' start at zero.
                Dim nodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                ' StrDateArr collects the account names in document order. The grid fill reads it
                ' by nLedCnt, never by nDataCNt.
                Dim StrDateArr As New ArrayList
                Dim strOpAmt As String = Nothing
                Dim strNettAmt As String = Nothing
                Dim strClAmt As String = Nothing
                Dim OpDrAmt As String = Nothing
                Dim OpCrAmt As String = Nothing
                Dim ClDrAmt As String = Nothing
                Dim ClCrAmt As String = Nothing
                For Each node1 As XmlNode In nodes
                    ' nLedCnt is the StrDateArr index for the next row. It rises only in the
                    ' even-entry branches, once for each row started.
                    Dim nLedCnt As Integer = 0
                    ' The DSPDISPNAME of each DSPACCNAME is collected in document order; an entry
                    ' without one is skipped.
                    Dim Ledgers As XmlNodeList = node1.SelectNodes("DSPACCNAME")
                    ' All names are read in a separate pass before any amounts, so the complete
                    ' list exists before the first row is created.
                    For Each Ledger As XmlNode In Ledgers
                        Try
                            ' SelectSingleNode returns Nothing when DSPDISPNAME is absent, and
                            ' reading InnerText then throws. The catch therefore skips the Add for
                            ' that entry.
                            AccName = Ledger.SelectSingleNode("DSPDISPNAME").InnerText
                            StrDateArr.Add(Ledger.SelectSingleNode("DSPDISPNAME").InnerText)
                        Catch ex As Exception

                        End Try

                    Next
                    ' nDataCNt counts the DSPACCINFO entries handled so far. Its parity decides
                    ' whether an entry opens a new row or completes the current one.
                    Dim nDataCNt As Integer = 0
                    ' DSPACCNAME and DSPACCINFO are selected as separate lists under the envelope.
                    ' For three accounts the reply should hold three names and six info entries;
                    ' nLedCnt then ends at 3 and nDataCNt at 6.
                    Dim AccNames As XmlNodeList = node1.SelectNodes("DSPACCINFO")
                    ' Amounts are matched to names by position only: row n takes StrDateArr(n). A
                    ' name that failed to read in the loop above shifts every later name by one
                    ' row.
                    For Each AccName_1 As XmlNode In AccNames
                        ' All seven amounts are cleared at the top of every entry, so no value can
                        ' carry over from the previous entry into this one's cells.
                        strOpAmt = Nothing : strNettAmt = Nothing : strClAmt = Nothing : OpDrAmt = Nothing
                        OpCrAmt = Nothing : ClDrAmt = Nothing : ClCrAmt = Nothing
                        ' A node missing from one entry leaves its variable Nothing for that
                        ' entry. Which nodes are read depends on the same checkboxes that set
                        ' DSPShowTrans and DSPShowNett in the request.
                        If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                            ' A node that is present but empty gives "", not Nothing. Such a value
                            ' passes the Contains test below as False and is written to the
                            ' right-hand column of its pair.
                            Try
                                strOpAmt = AccName_1.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                strNettAmt = AccName_1.SelectSingleNode("DSPNETTAMT/DSPNETTAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                strClAmt = AccName_1.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                            Catch ex As Exception

                            End Try
                        ElseIf Chk_ShowTrans.Checked = True Then
                            ' With transactions but no net figure, separate debit and credit
                            ' totals are read. They are written to columns 3/4 and 9/10 with "-"
                            ' removed, whatever the sign.
                            Try
                                ' Opening and closing come from the same DSPOPAMT and DSPCLAMT
                                ' nodes as in the branch above. Only the middle pair of values
                                ' differs.
                                strOpAmt = AccName_1.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ' In this branch, OpDrAmt and OpCrAmt receive the DSPDRAMT and
                                ' DSPCRAMT values. The grid fill writes them to the middle columns
                                ' of each half.
                                OpDrAmt = AccName_1.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OpCrAmt = AccName_1.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                strClAmt = AccName_1.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                            Catch ex As Exception

                            End Try
                        Else
                            ' With no transaction option, only the opening and closing
                            ' debit/credit pairs are read. Columns 3, 4, 9 and 10 stay empty.
                            Try
                                ' ClDrAmt and ClCrAmt are read only in this branch. The two
                                ' branches above leave them Nothing and never write them to the
                                ' grid.
                                OpDrAmt = AccName_1.SelectSingleNode("DSPOPDRAMT/DSPOPDRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                OpCrAmt = AccName_1.SelectSingleNode("DSPOPCRAMT/DSPOPCRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ClDrAmt = AccName_1.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                            Try
                                ClCrAmt = AccName_1.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText
                            Catch ex As Exception

                            End Try
                        End If

                        ' The three layout branches fill the cells identically and differ only in
                        ' GFName, which later picks the sheet name and the activity log entry. A
                        ' change to one branch must be made in all three. GFName is set only when
                        ' at least one entry is read.
                        If Rb_ItemWise.Checked = True Then
                            ' This literal is the key later passed to ListOfSheetNames and copied
                            ' into ALgReActualFuncName for the log.
                            GlobalVariable1.GFName = "TB_Led_HalfYearly"
                            ' This test must match the checkbox test used when the amounts were
                            ' read above. Otherwise the cells would take variables that were never
                            ' filled for this entry.
                            If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                ' Entries arrive two per account, in the order the periods were
                                ' requested. The even entry (Apr to Sep) starts a new row with the
                                ' name. The odd entry (Oct to Mar) fills columns 7 to 12 of that
                                ' same row. Example: entries 0 and 1 form row 0, entries 2 and 3
                                ' form row 1.
                                If nDataCNt Mod 2 = 0 Then
                                    ' Column 0 holds the name. For the first half-year, columns 1
                                    ' and 2 hold opening, 3 and 4 transactions, and 5 and 6
                                    ' closing; columns 7 to 12 repeat this layout for the second
                                    ' half-year.
                                    DGV_Display1.Rows.Add()
                                    Try
                                        ' An index past the collected names is caught, which
                                        ' leaves the name cell empty.
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' A value containing "-" goes to the left column of the
                                        ' pair with the sign removed; any other value goes to the
                                        ' right column. Example: "-1500.00" lands in column 1 as
                                        ' "1500.00", and "2300.00" lands in column 2. Contains is
                                        ' used, so a "-" anywhere in the text counts.
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            ' A value of Nothing throws at Contains, and the catch
                                            ' leaves both opening cells empty. An empty string
                                            ' lands here as an empty cell.
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Net amounts follow the same sign rule. For example,
                                        ' "-250.00" goes to column 3 as "250.00", while "250.00"
                                        ' goes to column 4.
                                        If strNettAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = (strNettAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = (strNettAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' A missing closing amount throws at Contains and leaves
                                        ' columns 5 and 6 empty for this half, while the other
                                        ' cells of the row are still filled.
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ' The name index moves on only when a row is started, so one
                                    ' name covers both halves.
                                    nLedCnt += 1
                                Else
                                    ' Because nDataCNt starts at zero, the first entry is always
                                    ' even. An odd entry therefore always has a row, added by the
                                    ' entry before it, to write into.
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strNettAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = (strNettAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = (strNettAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                ' With an odd number of entries, the last one starts a row whose
                                ' columns 7 to 12 stay empty.
                                nDataCNt += 1

                            ElseIf Chk_ShowTrans.Checked = True Then
                                ' The parity pairing is the same as above. Here, columns 3/4 and
                                ' 9/10 take the separate debit and credit values instead of one
                                ' net figure split by its sign.
                                If nDataCNt Mod 2 = 0 Then
                                    DGV_Display1.Rows.Add()
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    nLedCnt += 1
                                Else
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                nDataCNt += 1

                            Else
                                ' With no transaction option, each half fills only its opening and
                                ' closing pairs. The debit value always takes the left column and
                                ' the credit value the right.
                                If nDataCNt Mod 2 = 0 Then
                                    DGV_Display1.Rows.Add()
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    ' For the first half, opening debit goes to column 1, opening
                                    ' credit to column 2, closing debit to column 5, and closing
                                    ' credit to column 6.
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (ClDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (ClCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    nLedCnt += 1
                                Else
                                    ' The second half's opening pair goes to columns 7 and 8 and
                                    ' its closing pair to 11 and 12, mirroring the 1/2 and 5/6
                                    ' used for the first half.
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (ClDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (ClCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                End If
                                nDataCNt += 1

                            End If

                        ElseIf Rb_Grouped.Checked = True And Rb_Details.Checked = True Then
                            ' This literal selects the sheet name and log label used for grouped
                            ' detail output.
                            GlobalVariable1.GFName = "TB_GrpDet_HalfYearly"
                            ' From here to the end of this branch, the cell writes follow the
                            ' item-wise branch column for column.
                            If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                If nDataCNt Mod 2 = 0 Then
                                    DGV_Display1.Rows.Add()
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strNettAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = (strNettAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = (strNettAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    nLedCnt += 1
                                Else
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strNettAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = (strNettAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = (strNettAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                nDataCNt += 1

                            ElseIf Chk_ShowTrans.Checked = True Then
                                If nDataCNt Mod 2 = 0 Then
                                    DGV_Display1.Rows.Add()
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    nLedCnt += 1
                                Else
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                nDataCNt += 1

                            Else
                                If nDataCNt Mod 2 = 0 Then
                                    DGV_Display1.Rows.Add()
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (ClDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (ClCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    nLedCnt += 1
                                Else
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (ClDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (ClCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                End If
                                nDataCNt += 1

                            End If

                        ElseIf Rb_Grouped.Checked = True And Rb_Summary.Checked = True Then
                            ' This literal selects the sheet name and log label used for grouped
                            ' summary output.
                            GlobalVariable1.GFName = "TB_GrpSum_HalfYearly"
                            ' The cell writes below again follow the item-wise branch column for
                            ' column. Only the GFName value above differs.
                            If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                If nDataCNt Mod 2 = 0 Then
                                    DGV_Display1.Rows.Add()
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strNettAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = (strNettAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = (strNettAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    nLedCnt += 1
                                Else
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strNettAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = (strNettAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = (strNettAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                nDataCNt += 1

                            ElseIf Chk_ShowTrans.Checked = True Then
                                If nDataCNt Mod 2 = 0 Then
                                    DGV_Display1.Rows.Add()
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(3).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(4).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    nLedCnt += 1
                                Else
                                    Try
                                        If strOpAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (strOpAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (strOpAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(9).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(10).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If strClAmt.Contains("-") = True Then
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (strClAmt.Replace("-", ""))
                                        Else
                                            DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (strClAmt)
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                nDataCNt += 1

                            Else
                                If nDataCNt Mod 2 = 0 Then
                                    DGV_Display1.Rows.Add()
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(0).Value = StrDateArr(nLedCnt)
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(1).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(2).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(5).Value = (ClDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(6).Value = (ClCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    nLedCnt += 1
                                Else
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(7).Value = (OpDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(8).Value = (OpCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(11).Value = (ClDrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display1.Rows(DGV_Display1.RowCount - 1).Cells(12).Value = (ClCrAmt.Replace("-", ""))
                                    Catch ex As Exception

                                    End Try
                                End If
                                nDataCNt += 1

                            End If

                        End If
                    Next
                Next

            Catch ex As Exception
                ' Parsing or grid errors stop here, before any worksheet is created.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Exit Sub here skips the activity log entry and the worksheet, so a failed parse
                ' leaves the workbook unchanged.
                Exit Sub
            End Try
            Try

                ' A failure here is ignored, and the log entry is still written.
                GlobalVariable1.GetCompanyName()

            Catch ex As Exception

            End Try
            ' The log fields are filled and the entry written before the empty-grid check, so a
            ' run with no records is still logged.
            GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
            ' gReFirstFld is not set anywhere in this method, so whatever value it already holds
            ' goes into the log.
            GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
            GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
            Try


                ' If no workbook is open, this access throws, and ActivityLogWrkBkName keeps the
                ' value it held before.
                GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name

            Catch ex As Exception

            End Try
            Try

                ' This is read before Worksheets.Add, so the log records the sheet that was active
                ' before the new one is added.
                GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

            Catch ex As Exception

            End Try
            Try


                ' The full path of the active workbook is logged alongside its name.
                GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            Catch ex As Exception

            End Try
            ' Marks this log entry with a fixed label for the period-wise reports.
            GlobalVariable1.ALgReintFld = "Period-wise"
            ' This call has no local Try, so a failure here goes to the final catch, and no sheet
            ' is created.
            GlobalVariable1.TCAAT_AddTo_Table(1)
            ' RowCount is zero when the reply held no DSPACCINFO entries, or when no layout branch
            ' matched the radio buttons.
            If DGV_Display1.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Worksheets.Add makes the new sheet active, and every step below writes through
            ' ActiveSheet. Nothing in between may switch the active sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name)) 'Add worksheet
            ' GFName, set during the grid fill, is the key used to look up the new sheet's name.
            Dim varworksheet = GlobalVariable1.GFName
            Try


                ' If the name lookup fails, the sheet keeps Excel's default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames(varworksheet)

            Catch ex As Exception

            End Try
            Try

                ' Errors from Delimiters are ignored, and the export continues with the header
                ' row.
                GlobalVariable1.Delimiters()

            Catch ex As Exception

            End Try
            'Adding column headers to excel sheet
            Dim iCol As Integer = 0
            ' Excel cells are 1-based, hence iCol + 1. Grid column 0 goes to column A.
            For iCol = 0 To DGV_Display1.Columns.Count - 1

                ' Row 1 gets the grid's header texts, one per column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, iCol + 1) = DGV_Display1.Columns(iCol).HeaderText.ToString

            Next

            '---------------Copy the entire recordset----------
            With Globals.ThisAddIn.Application.ActiveSheet
                ' Bolds row 1 straight after the header texts are written.
                .range("A1").EntireRow.Font.Bold = True
            End With
            ' Headers are already in row 1, so the copy leaves them out. The tab-separated text
            ' goes through the system clipboard, replacing whatever the user had there, and is
            ' cleared after the paste.
            DGV_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' GetClipboardContent returns content only for the selected cells, so SelectAll is
            ' needed to take the whole grid.
            DGV_Display1.SelectAll()
            ' If the content is not a string, TryCast yields Nothing. Clipboard.SetText then
            ' throws, and the final catch handles it.
            Dim objResults As String = TryCast(DGV_Display1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' The text is set as Unicode, so account names with non-ASCII characters survive the
            ' paste.
            Clipboard.SetText(objResults, TextDataFormat.UnicodeText)

            With Globals.ThisAddIn.Application.ActiveSheet
                ' The target starts at row 2 and ends at row RowCount + 1 because row 1 holds the
                ' headers. Example: 40 rows and 13 columns fill row 2 to row 41, up to the 13th
                ' column.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display1.ColumnCount) & (DGV_Display1.RowCount + 1)).Select()
                ' Worksheet.Paste with no destination pastes at the current selection, which is
                ' why the target range is selected first.
                .Paste()
            End With
            Clipboard.Clear()

            ' releaseObject1 receives the sheet object from this ActiveSheet call. Every later
            ' line fetches ActiveSheet again through the Application.
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            'Changing the Sheet Tab color to Blue
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            'Fitting the column widths to their contents
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' UsedRange now spans the header row and the pasted block, so both alignments cover
            ' every written cell.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' With row 2 selected, FreezePanes freezes everything above it, so the header row
            ' stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Centres the header row for now. A later block left-aligns it again.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.verticalalignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Autofit runs again after the header row is re-aligned and bolded, so the widths
            ' reflect the header formatting at this point.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' This must run after autofit. Any column wider than 80 is capped at 80 and wrapped,
            ' so a column that autofit made 120 wide becomes 80 with wrapping.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                ' UsedRange starts at A1 here because the headers begin there, so i + 1 walks
                ' column 1 up to the last filled column.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                ' Selection is the whole column just selected, so ColumnWidth reads that column's
                ' autofit width.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    ' Wrapping the capped column lets longer text run on to extra lines instead of
                    ' being cut off at the narrower width.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                ' Selecting the header cell again leaves a single cell selected before the next
                ' column is handled.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            ' FreezeHeaderRow has no local Try, so an error here goes to the final catch after the
            ' sheet has already been filled.
            GlobalVariable1.FreezeHeaderRow()
            Try


                ' EmpCol and HalfYearlyAcc each run in their own Try, so a failure in one does not
                ' stop the other or the formatting after them.
                EmpCol()

            Catch ex As Exception

            End Try
            Try

                HalfYearlyAcc()

            Catch ex As Exception

            End Try


            ' Resets the selection to A1 before the alignment blocks below, which select whole
            ' columns.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try

                ' Column A is aligned left and B through Z right. The amounts use columns B to M;
                ' any column past Z keeps the left alignment set earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                ' Expanding A2 to its entire column applies the left alignment to all of column A,
                ' header included.
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Expanding B2:Z2 to entire columns right-aligns columns B to Z from top to
                ' bottom, including the header cells until the next block changes row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try

                ' Left-aligns the header row, replacing the centering set above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            ' The progress bar ends here, before file cleanup, filtering and the renaming calls,
            ' which therefore run without it.
            GlobalVariable1.EndProgressBar()


            Try
                ' Removes the fallback file whether or not it was used.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try

                ' Application.Range refers to the active sheet, so the filter goes on the new
                ' sheet's header row.
                Globals.ThisAddIn.Application.Range("A1").Select
                ' AutoFilter on a single cell applies to the block of filled cells around it, here
                ' the header row together with the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter

            Catch ex As Exception

            End Try
            Try

                ' Both calls share one Try, so if HormoniseColName throws, HormoniseWorksheetName
                ' is skipped.
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()

            Catch ex As Exception

            End Try

            ' Leaves A1 selected on the new sheet when the method finishes.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception
            ' This catch also receives errors from the Excel steps after the grid fill, such as
            ' the clipboard copy or FreezeHeaderRow, by which point the new sheet may already
            ' exist.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' This catch restores both ScreenUpdating and DisplayAlerts before the message is
            ' shown.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        End Try
        ' Reached on success and after the outer catch; the early Return and Exit Sub paths skip
        ' it.
        Me.Close()
    End Sub
End Class
