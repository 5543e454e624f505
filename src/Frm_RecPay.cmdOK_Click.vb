' Handles the OK button of a receipts-and-payments form. It builds an XML export request from the
' chosen source, layout and options, fetches the XML reply, and writes the resulting rows to a new
' worksheet in the active Excel workbook. The request is stored in GlobalVariable1.RequestXML
' before GlobalVariable1.Response_TallyRequest is called. Account names (DSPACCNAME) and amount
' groups (RPAMT) in the reply are paired by position and loaded into one of two grids:
' Dgv_Display1 for ledger-wise or DGV_Display for grouped. The filled grid is copied through the
' clipboard into a sheet named from GlobalVariable1.GFName and formatted; an activity-log entry is
' added unless a rerun is flagged, and the form then closes. Excel screen updating and alerts are
' switched off while this runs.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_RecPay
    Inherits System.Windows.Forms.Form


    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Screen updating and alerts stay off for the whole run. The successful path and the error
        ' handlers below set both back to True.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' gContent is sent in the DSPShowNett static variable of every request variant. It is
        ' "Yes" when the net balance checkbox is ticked and "No" otherwise.
        Dim gContent As String = Nothing
        If Chk_NettBalLedger.Checked = True Then
            gContent = "Yes"
        Else
            gContent = "No"
        End If
        ' Any exception that no inner Try catches ends up in the handler at the bottom. That
        ' handler shows the exception message and restores the Excel flags.
        Try
            ' **** Total Progress Bar Start ****
            GlobalVariable1.STartProgressBar()

            ' **** Date Validation ****
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                ' The comparison uses only the date parts, so the same calendar day for start and
                ' end is accepted. A start date later than the end date stops the run before any
                ' request is built.
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' **** Check Response Begin ****

            Dim RespxmlContent As String = Nothing
            ' RequestXML is cleared first. If none of the radio-button branches below matches, the
            ' request is sent as Nothing rather than with a leftover value from an earlier run.
            GlobalVariable1.RequestXML = Nothing
            Try
                ' *******Custom Export****
                If Rb_TallyGateway.Checked = True Then
                    ' In the gateway branch, no from or to dates are sent, so the date pickers
                    ' only feed the validation above and the saved log fields. Ledger-wise sets
                    ' IsLedgerWise to Yes. Grouped sets it to No and adds ExplodeFlag, which is
                    ' Yes for details and No for summary.
                    If Rb_LedgerWise.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                    "<HEADER>" &
                                    "<VERSION>1</VERSION>" &
                                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                    "<TYPE>Data</TYPE>" &
                                    "<ID>Receipts and Payments</ID>" &
                                    "</HEADER>" &
                                    "<BODY>" &
                                "<DESC>" &
                                    "<STATICVARIABLES>" &
                                    "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                    "<DSPShowNett>" & gContent & "</DSPShowNett>" &
                               "</STATICVARIABLES>" &
                              "<TDL>" &
                              "<TDLMESSAGE>" &
                              "<REPORT NAME=" & Chr(34) & "Receipts and Payments" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                              "<ADD> SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
                              "</REPORT>" &
                              "</TDLMESSAGE>" &
                              "</TDL>" &
                              "</DESC>" &
                              "</BODY>" &
                              "</ENVELOPE>"
                    ElseIf Rb_Grouped.Checked = True Then
                        ' If Rb_Grouped is checked but neither Rb_Details nor Rb_Summary is, no
                        ' request is built in this branch.
                        If Rb_Details.Checked = True Then
                            GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                   "<HEADER>" &
                                   "<VERSION>1</VERSION>" &
                                   "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                   "<TYPE>Data</TYPE>" &
                                   "<ID>Receipts and Payments</ID>" &
                             "</HEADER>" &
                             "<BODY>" &
                             "<DESC>" &
                             "<STATICVARIABLES>" &
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                              "<DSPShowNett>" & gContent & "</DSPShowNett>" &
                             "</STATICVARIABLES>" &
                             "<TDL>" &
                             "<TDLMESSAGE>" &
                              "<REPORT NAME=" & Chr(34) & "Receipts and Payments" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                              "<ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                              "<ADD> SET: ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
                            "</REPORT>" &
                            "</TDLMESSAGE>" &
                             "</TDL>" &
                             "</DESC>" &
                             "</BODY>" &
                             "</ENVELOPE>"
                        ElseIf Rb_Summary.Checked = True Then
                            GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                   "<HEADER>" &
                                   "<VERSION>1</VERSION>" &
                                   "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                   "<TYPE>Data</TYPE>" &
                                   "<ID>Receipts and Payments</ID>" &
                             "</HEADER>" &
                             "<BODY>" &
                             "<DESC>" &
                             "<STATICVARIABLES>" &
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                             "<DSPShowNett>" & gContent & "</DSPShowNett>" &
                             "</STATICVARIABLES>" &
                             "<TDL>" &
                             "<TDLMESSAGE>" &
                              "<REPORT NAME=" & Chr(34) & "Receipts and Payments" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                              "<ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                              "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                            "</REPORT>" &
                            "</TDLMESSAGE>" &
                             "</TDL>" &
                             "</DESC>" &
                             "</BODY>" &
                             "</ENVELOPE>"
                        End If
                    End If
                ElseIf Rb_Custom.Checked = True Then
                    If Rb_LedgerWise.Checked = True Then
                        ' The custom branch builds the same three layouts as the gateway branch
                        ' and adds SVFROMDATE and SVTODATE. Day, month and year are joined with
                        ' "/" without zero padding, so day 5 of month 3 is written as "5/3/"
                        ' followed by the four-digit year.
                        GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                   "<HEADER>" &
                                   "<VERSION>1</VERSION>" &
                                   "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                   "<TYPE>Data</TYPE>" &
                                   "<ID>Receipts and Payments</ID>" &
                             "</HEADER>" &
                             "<BODY>" &
                             "<DESC>" &
                             "<STATICVARIABLES>" &
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                              "<DSPShowNett>" & gContent & "</DSPShowNett>" &
              "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE>" &
                 "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE>" &
                             "</STATICVARIABLES>" &
                             "<TDL>" &
                             "<TDLMESSAGE>" &
                              "<REPORT NAME=" & Chr(34) & "Receipts and Payments" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                              "<ADD> SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
                          "</REPORT>" &
                          "</TDLMESSAGE>" &
                             "</TDL>" &
                             "</DESC>" &
                             "</BODY>" &
                             "</ENVELOPE>"
                    ElseIf Rb_Grouped.Checked = True Then
                        ' Same as the gateway grouped-details request, plus the date range.
                        ' ExplodeFlag Yes selects the detailed grouped layout.
                        If Rb_Details.Checked = True Then
                            GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                  "<HEADER>" &
                                  "<VERSION>1</VERSION>" &
                                  "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                  "<TYPE>Data</TYPE>" &
                                  "<ID>Receipts and Payments</ID>" &
                            "</HEADER>" &
                            "<BODY>" &
                            "<DESC>" &
                            "<STATICVARIABLES>" &
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                             "<DSPShowNett>" & gContent & "</DSPShowNett>" &
              "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE>" &
                 "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE>" &
                            "</STATICVARIABLES>" &
                            "<TDL>" &
                            "<TDLMESSAGE>" &
                            "<REPORT NAME=" & Chr(34) & "Receipts and Payments" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                             "<ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                             "<ADD> SET: ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
                            "</REPORT>" &
                            "</TDLMESSAGE>" &
                            "</TDL>" &
                            "</DESC>" &
                            "</BODY>" &
                            "</ENVELOPE>"
                        ElseIf Rb_Summary.Checked = True Then
                            ' Same as the gateway grouped-summary request, plus the date range.
                            ' ExplodeFlag No selects the summary grouped layout.
                            GlobalVariable1.RequestXML = "<ENVELOPE>" &
                                  "<HEADER>" &
                                  "<VERSION>1</VERSION>" &
                                  "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                  "<TYPE>Data</TYPE>" &
                                  "<ID>Receipts and Payments</ID>" &
                            "</HEADER>" &
                            "<BODY>" &
                            "<DESC>" &
                            "<STATICVARIABLES>" &
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                             "<DSPShowNett>" & gContent & "</DSPShowNett>" &
              "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE>" &
                 "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE>" &
                            "</STATICVARIABLES>" &
                            "<TDL>" &
                            "<TDLMESSAGE>" &
                            "<REPORT NAME=" & Chr(34) & "Receipts and Payments" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                             "<ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                             "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                            "</REPORT>" &
                            "</TDLMESSAGE>" &
                            "</TDL>" &
                            "</DESC>" &
                            "</BODY>" &
                            "</ENVELOPE>"
                        End If

                    End If

                End If
                ' The pickers' display text is saved, not their Date values, so the stored format
                ' follows each control's Format setting. The start date goes to gReMaxVal and the
                ' end date to gReMinVal.
                gReMaxVal = Dtp_StartDate.Text
                gReMinVal = Dtp_EndDate.Text
                Try
                    ' The full request envelope is also kept in gReSecFld.
                    gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception

                End Try
                RespxmlContent = Nothing
                ' Response_TallyRequest takes no arguments. The envelope built above is left in
                ' GlobalVariable1.RequestXML before this call, so the assignment order matters.
                RespxmlContent = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every question mark anywhere in the reply is removed, including any inside
                    ' names or values. If the reply is Nothing, Replace throws and the exception
                    ' is ignored; the Nothing check further down handles that case.
                    RespxmlContent = RespxmlContent.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' HttpReplace also runs again just after this Try block, so on the normal path
                    ' it runs twice. Its exceptions are ignored both times.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' An exception while building or sending the request ends here. The progress bar
                ' is closed, Excel's flags are restored, and the exception message is shown with a
                ' connection prefix.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' VB string equality treats Nothing and "" as equal, so both a missing reply and an
            ' empty reply end the run quietly with no message.
            If RespxmlContent = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try
                ' Encoded line breaks are removed before parsing, so a name split across lines is
                ' joined without a separator. "Cash&#13;&#10;Book" becomes "CashBook".
                RespxmlContent = RespxmlContent.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try
            Try
                ' Carriage-return entities left on their own after the pair removal above are also
                ' dropped.
                RespxmlContent = RespxmlContent.Replace("&#13;", "")
            Catch ex As Exception

            End Try
            Try
                ' Line-feed entities left on their own are dropped as well. After these three
                ' steps, no encoded CR or LF remains in the text passed to the parser.
                RespxmlContent = RespxmlContent.Replace("&#10;", "")
            Catch ex As Exception

            End Try
            '-----------------------------------------------------------------------------------------------------------------------
            Try
                ' If the fallback load below also throws, or anything else fails while filling the
                ' grids, the handler at the end of this block deletes the temporary file, shows
                ' the message and exits.
                Dim xmlDoc As XmlDocument = New XmlDocument()
                Try
                    ' The fallback loads test_Db.XML from pfFolderPath. That file is deleted near
                    ' the end of a successful run or when this block fails; other exits leave it.
                    xmlDoc.Load(New StringReader(RespxmlContent))

                Catch ex As Exception
                    ' GetNewXMLFile receives the cleaned reply text. The next line then reads the
                    ' file at the fixed path under pfFolderPath.
                    GetNewXMLFile(RespxmlContent)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' "/ENVELOPE" is an absolute path, so it matches only a root element named
                ' ENVELOPE, giving at most one node. If the root has any other name, no rows are
                ' produced and the run ends with the no-records message.
                Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim gSamString As String = ""
                ' gRowCount1 is the position of the current DSPACCNAME element among the
                ' envelope's DSPACCNAME children. It starts at 0 for each envelope node.
                For Each node As XmlNode In nodes
                    Dim gRowCount1 As Integer = 0

                    ' Only direct children of ENVELOPE named DSPACCNAME are read, in document
                    ' order.
                    Dim ChildNode As XmlNodeList = node.SelectNodes("DSPACCNAME")
                    For Each child As XmlNode In ChildNode
                        Try
                            ' If DSPDISPNAME is missing, the exception is swallowed and gSamString
                            ' is cleared, so this row is written with an empty name.
                            gSamString = child.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                            gSamString = ""

                        End Try


                        ' gRowCount is the position within the RPAMT list. It restarts at 0 for
                        ' every name, because the whole amount list is scanned again for each
                        ' name.
                        Dim gRowCount As Integer = 0

                        Try

                            ' Names and amounts are paired by position: the nth DSPACCNAME goes
                            ' with the nth RPAMT. With 3 names and 3 amount groups, the inner loop
                            ' runs 9 times and writes 3 rows. With 4 names and 3 groups, the
                            ' fourth name finds no match and gets no row.
                            Dim ChildNode1 As XmlNodeList = node.SelectNodes("RPAMT")
                            For Each child1 As XmlNode In ChildNode1


                                ' Only the RPAMT whose position equals the current name's position
                                ' is used. Every other iteration only advances the counter.
                                If Not gRowCount1 = gRowCount Then

                                Else
                                    ' Each amount stays Nothing when its child element is missing,
                                    ' because SelectSingleNode returns Nothing and reading
                                    ' InnerText throws an exception that is swallowed.
                                    Dim gSubAmt As String = Nothing
                                    Dim gMainAmt As String = Nothing
                                    Dim gBalAmt As String = Nothing
                                    Try
                                        gSubAmt = child1.SelectSingleNode("RPSUBAMT").InnerText
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        gMainAmt = child1.SelectSingleNode("RPMAINAMT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        gBalAmt = child1.SelectSingleNode("RPBALAMT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' GFName is set again for every written row. It later names
                                    ' the new sheet and is copied into the activity log. If no row
                                    ' is written, GFName keeps whatever value it had before this
                                    ' run.
                                    If Rb_LedgerWise.Checked = True Then
                                        GlobalVariable1.GFName = "RecPay_Ledgerwise"
                                    ElseIf Rb_Grouped.Checked = True Then
                                        If Rb_Details.Checked = True Then
                                            GlobalVariable1.GFName = "RecPay_Grouped_Del"
                                        ElseIf Rb_Summary.Checked = True Then
                                            GlobalVariable1.GFName = "RecPay_Grouped_Sum"
                                        End If
                                    End If
                                    ' Ledger-wise rows go to Dgv_Display1 and grouped rows go to
                                    ' DGV_Display, so only one grid is filled in a run. Their
                                    ' column orders differ, as the branches below show.
                                    If Rb_LedgerWise.Checked = True Then

                                        Try
                                            Dgv_Display1.Rows.Add()
                                            ' Column 0 always holds the account name, which is
                                            ' empty when DSPDISPNAME was missing.
                                            Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(0).Value = gSamString
                                            ' When Chk_NegativeSign is ticked, amounts are copied
                                            ' exactly as received, signs included.
                                            If Chk_NegativeSign.Checked = True Then
                                                ' Because Nothing equals "" in VB, a missing
                                                ' RPBALAMT also takes this branch and falls back to
                                                ' the main amount.
                                                If gBalAmt = "" Then
                                                    Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(1).Value = gMainAmt
                                                ElseIf Not gBalAmt = "" Then
                                                    Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(1).Value = gBalAmt
                                                End If
                                                ' In the ledger-wise layout, column 2 holds the sub
                                                ' amount. This column lands in sheet column C, which
                                                ' is deleted after formatting further down.
                                                Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(2).Value = gSubAmt
                                            ElseIf Chk_NegativeSign.Checked = False Then
                                                ' When Chk_NegativeSign is not ticked, every "-" in
                                                ' the text is removed. For example, a main amount of
                                                ' "-1200.00" with no balance is written as
                                                ' "1200.00".
                                                If gBalAmt = "" Then
                                                    ' If gMainAmt or gSubAmt is Nothing, its cell is
                                                    ' written as empty.
                                                    Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(1).Value = If(gMainAmt, "").Replace("-", "")
                                                ElseIf Not gBalAmt = "" Then
                                                    ' gBalAmt is non-empty in this branch, so calling
                                                    ' Replace on it directly cannot hit a Nothing value.
                                                    Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(1).Value = gBalAmt.Replace("-", "")
                                                End If
                                                Dgv_Display1.Rows(Dgv_Display1.RowCount - 1).Cells(2).Value = If(gSubAmt, "").Replace("-", "")

                                            End If

                                        Catch ex As Exception

                                        End Try

                                    ElseIf Rb_Grouped.Checked = True Then

                                        Try
                                            ' A failure while writing a grouped row is ignored,
                                            ' and that row may be left partly filled.
                                            DGV_Display.Rows.Add()
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = gSamString
                                            If Chk_NegativeSign.Checked = True Then

                                                ' The grouped layout puts the sub amount first, in
                                                ' column 1, and the balance-or-main amount in column
                                                ' 2. This is the reverse of the ledger-wise layout.
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = gSubAmt
                                                If gBalAmt = "" Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = gMainAmt
                                                ElseIf Not gBalAmt = "" Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = gBalAmt
                                                End If
                                            ElseIf Chk_NegativeSign.Checked = False Then
                                                ' The If operator turns a missing sub amount into ""
                                                ' before Replace is called, so the cell becomes
                                                ' empty instead of throwing.
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = If(gSubAmt, "").Replace("-", "")

                                                If gBalAmt = "" Then
                                                    ' As in the ledger-wise layout, the main amount is
                                                    ' used only when no balance amount came back.
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = If(gMainAmt, "").Replace("-", "")
                                                ElseIf Not gBalAmt = "" Then
                                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = gBalAmt.Replace("-", "")
                                                End If
                                            End If

                                        Catch ex As Exception

                                        End Try
                                    End If
                                End If
                                ' The counter advances for every RPAMT, whether or not it matched,
                                ' so that positions stay aligned with the element order.
                                gRowCount = gRowCount + 1
                            Next
                        Catch ex As Exception

                        End Try

                        ' The name position advances even if no matching amount was found or
                        ' writing the row failed. A skipped name therefore never shifts later
                        ' pairings.
                        gRowCount1 = gRowCount1 + 1

                    Next
                Next


            Catch ex As Exception
                ' The temporary file is removed here because the fallback load may have created
                ' it.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Try
                    If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                        File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                    End If
                Catch ex2 As Exception
                End Try
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            ' The grouped export path. It logs the run, exits if the grid is empty, then pastes
            ' DGV_Display into a new sheet and formats it.
            If Rb_Grouped.Checked = True Then
                Try
                    ' When TCAAT_Rerun_Status is "Yes", no activity-log entry is added.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else

                        ' ACTIVITY LOG FUNCTION CALL BEGIN
                        Try
                            ' The log fields are filled before the new sheet is added. The
                            ' recorded workbook, sheet and path are therefore those that were
                            ' active when OK was pressed.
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
                            GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try
                        Try
                            GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try
                        ' ACT LOG TABLE CALL 
                        GlobalVariable1.TCAAT_AddTo_Table(1)
                        ' ACTIVITY LOG FUNCTION CALL END

                    End If

                Catch ex As Exception

                End Try
                ' The log entry above is written before this check, so a run that returns no rows
                ' is still logged.
                If DGV_Display.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

                Dim ws As Object
                ' Worksheets.Add places the new sheet after the sheet that is currently active and
                ' makes it active. Every ActiveSheet reference below therefore means the new
                ' sheet.
                ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim WsName As String = GlobalVariable1.GFName
                Dim RenamedWsName As String

                Try
                    ' The new sheet takes the name returned by ListOfSheetNames. If that call or
                    ' the rename throws, the sheet keeps Excel's default name.
                    RenamedWsName = ListOfSheetNames(WsName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = RenamedWsName
                Catch ex As Exception


                End Try

                Try
                    ' Delimiters is called only on the grouped path, before the paste. Any
                    ' exception it raises is ignored.
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                For i = 0 To DGV_Display.Columns.Count - 1
                    ' Row 1 receives the grid's header texts in column order, starting at column
                    ' A.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).value = DGV_Display.Columns(i).HeaderText.ToString
                Next

                Dim xlSheet As Object, missing As Object
                xlSheet = Globals.ThisAddIn.Application.ActiveSheet
                ' Missing.Value is passed as the omitted second argument of Range.
                missing = System.Reflection.Missing.Value
                Dim oRange As Object
                oRange = xlSheet.Range("A1", missing)
                oRange.EntireRow.Font.Bold = True

                ' Header text is left out of the clipboard copy because row 1 already holds the
                ' headers.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()

                ' GetClipboardContent returns the selected cells as tab-separated Unicode text,
                ' one line per grid row. If that data is not a string, TryCast yields Nothing,
                ' SetText throws, and the outer handler reports the error.
                Dim DGVData As String = TryCast(DGV_Display.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                ' This replaces whatever the user had on the clipboard. The clipboard is cleared
                ' again straight after the paste.
                Clipboard.SetText(DGVData, TextDataFormat.UnicodeText)

                ' The paste target starts at A2 and ends at the column that ConvertToLetter
                ' returns for the grid's column count. For example, if it returns "C" for 3
                ' columns and the grid has 10 rows, the range is "A2:C11".
                xlSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, missing).Select()

                xlSheet.Paste()
                Clipboard.Clear()
                oRange = Nothing
                ' After this release, the code works only through
                ' Globals.ThisAddIn.Application.ActiveSheet and no longer uses xlSheet.
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                ' Row 1 is centred here. Whole-column alignment later overrides this, so it is
                ' centred once more near the end.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' VB evaluates the loop bound once, using the used-range column count at that
                ' moment.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                    ' A column that autofit made wider than 80 is capped at 80 and its text wraps.
                    ' For example, a width of 120 becomes 80 with wrapped text.
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
                Next

            End If

            ' The ledger-wise export path. It mirrors the grouped path but reads Dgv_Display1 and
            ' does not call Delimiters.
            If Rb_LedgerWise.Checked = True Then
                Try
                    ' As on the grouped path, a rerun skips the activity-log entry.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else

                        ' ACTIVITY LOG FUNCTION CALL BEGIN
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
                            GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try
                        Try
                            GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try
                        ' ACT LOG TABLE CALL 
                        GlobalVariable1.TCAAT_AddTo_Table(1)
                        ' ACTIVITY LOG FUNCTION CALL END

                    End If

                Catch ex As Exception

                End Try
                ' This empty check also runs after the log entry, so an empty ledger-wise run is
                ' still logged.
                If Dgv_Display1.RowCount = 0 Then
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

                Dim ws As Object
                ' The new sheet becomes the active sheet, so all later ActiveSheet calls apply to
                ' it.
                ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim WsName As String = GlobalVariable1.GFName
                Dim RenamedWsName As String

                Try
                    ' If naming fails, the sheet keeps its default name and the export continues.
                    RenamedWsName = ListOfSheetNames(WsName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = RenamedWsName
                Catch ex As Exception


                End Try


                For i = 0 To Dgv_Display1.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).value = Dgv_Display1.Columns(i).HeaderText.ToString
                Next

                Dim xlSheet As Object, missing As Object
                xlSheet = Globals.ThisAddIn.Application.ActiveSheet
                missing = System.Reflection.Missing.Value
                Dim oRange As Object
                oRange = xlSheet.Range("A1", missing)
                oRange.EntireRow.Font.Bold = True

                Dgv_Display1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display1.SelectAll()

                ' The rows are copied without headers as tab-separated text and pasted below the
                ' headers written in row 1.
                Dim DGVData As String = TryCast(Dgv_Display1.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(DGVData, TextDataFormat.UnicodeText)

                ' The range spans from A2 to the column that ConvertToLetter returns for the
                ' grid's column count, and down to row RowCount + 1.
                xlSheet.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display1.ColumnCount) & Dgv_Display1.RowCount + 1, missing).Select()

                xlSheet.Paste()
                Clipboard.Clear()
                oRange = Nothing
                releaseObject1(xlSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                ' Columns are autofitted here and again after the header row is reformatted.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Freezing at row 2 keeps the header row fixed while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Columns wider than 80 after autofit are capped at 80 and set to wrap text.
                For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
                Next
            End If


            Try

                ' Columns B and C get the Comma number style on either path. On the ledger-wise
                ' path, column C is deleted just below, after this style is applied.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Try
                ' Column A, which holds the names, is aligned left.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' The entire columns B through E are aligned right, including their header cells
                ' in row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:E2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            If Rb_LedgerWise.Checked = True Then

                Try

                    ' In the ledger-wise layout, column C holds the sub amount. Deleting it leaves
                    ' the name and the balance-or-main amount, and shifts any columns to the right
                    ' of C one place left.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete

                Catch ex As Exception

                End Try
            Else

            End If
            ' **** Ledger Wise and Grouped Report Ends Here ****
            Try
                ' Row 1 is centred again because the whole-column alignments above also changed
                ' the header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            ' The progress bar is closed before the temporary file is removed and before the final
            ' sheet touches below.
            GlobalVariable1.EndProgressBar()

            Try
                ' Delete the XML file from path
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End If

            Catch ex As Exception

            End Try
            Try
                ' AutoFilter with no arguments is applied to the region around A1 of the active
                ' sheet, which adds filter arrows to the header row.
                Globals.ThisAddIn.Application.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' Non Editable
                GlobalVariable1.HormoniseColName()
                ' Both calls share one Try, so if the column call throws, the worksheet call is
                ' skipped.
                GlobalVariable1.HormoniseWorksheetName()
                ' Non Editable
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            ' The form closes before Excel's flags are restored. The restore lines just below and
            ' after the Try still run in this method.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            ' Errors not handled by any inner block end here. The message is shown with screen
            ' updating still off, and the flags are restored afterwards.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try
        ' These lines run after the outer Try completes or its handler finishes. Paths that leave
        ' with Exit Sub never reach them.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

End Class
