' Builds a trial-balance export request, either with no period or with the dates picked on the
' form, and sends it through the shared request helper. The XML reply is patched so each account
' entry carries PRIMARYGROUP and PARENT elements, then read into parallel lists that are joined by
' position into the grid Dgv_TBLedgersWithGroups. The grid is copied through the clipboard onto a
' new worksheet after the active one, where it is formatted and trimmed of unwanted group columns.
' The sheet is then filtered and sorted. An activity-log record is written before the sheet is
' built, and the fallback XML file is deleted near the end.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Tools.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports T_CAAT.Utility_Sql
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF


Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form


#Region "TB Ledgers with Group"
    ''' <summary>
    ''' Runs the whole report: request, response clean-up, parsing, grid filling, sheet creation,
    ''' formatting and sorting. Alerts and screen updating are switched off for the run; only the
    ''' error paths visible here turn screen updating back on, and only the outer catch restores
    ''' both settings. Each step sits in its own Try so one failing step does not stop later ones.
    ''' </summary>
    Private Sub TB_LedgersWithGroup()
        ' Alerts are suppressed so that the sheet and column work below raises no prompts in
        ' Excel.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            'Add Wait cursor start
            GlobalVariable1.STartProgressBar()
            ' The grid is emptied first because its RowCount later decides between the "No Records
            ' Found" sheet and the data sheet. Leftover rows from an earlier run would also be
            ' pasted again.
            Dgv_TBLedgersWithGroups.Rows.Clear()
            Dim tResult As String = Nothing
            ' Reset so that a stale request from another report is not sent. If neither radio
            ' button is checked, it stays Nothing.
            RequestXML = Nothing

            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The gateway option sends no SVFROMDATE or SVTODATE, so the period is left to
                    ' the receiving side. The TDL part adds two fields to ledger lines of the
                    ' Trial Balance report, tagged Parent and PrimaryGroup, and sets the report to
                    ' be ledger-wise.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>Yes</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>Yes</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypEField</ADD></LINE><FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$Parent:Ledger:#DSPDispName</SET><XMLTAG>Parent</XMLTAG></FIELD><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypFField</ADD></LINE><FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$_PrimaryGroup:Ledger:#DSPDispName</SET><XMLTAG>PrimaryGroup</XMLTAG></FIELD><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: IsLedgerWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Same request as the gateway branch, plus a from-date and to-date built from
                    ' the two pickers. Each date is written as day/month/year with no zero padding
                    ' and is wrapped in literal quote characters inside the element.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE><SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE><DSPShowOpening>Yes</DSPShowOpening><DSPShowClosing>Yes</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>Yes</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypEField</ADD></LINE><FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$Parent:Ledger:#DSPDispName</SET><XMLTAG>Parent</XMLTAG></FIELD><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><OPTIONS>Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS></LINE><LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No""><ADD>Field:At Beginning:TypFField</ADD></LINE><FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No""><USE>Name Field</USE><SET>$_PrimaryGroup:Ledger:#DSPDispName</SET><XMLTAG>PrimaryGroup</XMLTAG></FIELD><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: IsLedgerWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                Try
                    ' The request text is kept in gReSecFld because it later becomes ALgReSecFld
                    ' for the activity log. A failure here is ignored and does not stop the
                    ' request.
                    gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception

                End Try

                tResult = Nothing
                ' Called with no argument after RequestXML has been set above, so the request must
                ' be assigned before this line. A connection failure jumps to the catch below,
                ' which ends the method with a message.
                tResult = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" character is removed from the whole response, including from
                    ' ledger names. If the response is Nothing, the NullReferenceException is
                    ' swallowed and the empty-response check further down handles it.
                    tResult = tResult.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' Any failure inside HttpReplace is ignored so that it cannot be reported as a
                    ' connection error.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The method exits here before any grid or sheet work has been done. As a result,
                ' no worksheet is added when the request fails.
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                ' Runs again outside the connection block; any failure is ignored.
                HttpReplace()
            Catch ex As Exception

            End Try
            Try
                Dim dump As String = Nothing
                dump = tResult
                ' A flattened copy with CR/LF pairs removed is used only for the Contains checks.
                ' For example, "<ENVELOPE>" followed by CRLF and " <DSPACCNAME>" becomes
                ' "<ENVELOPE> <DSPACCNAME>", which matches the check string.
                dump = System.Text.RegularExpressions.Regex.Replace(dump, vbCrLf, "")
                Dim check As String = "<ENVELOPE> <DSPACCNAME>"

                ' When the first account name directly follows ENVELOPE, that entry has no group
                ' fields. Empty PRIMARYGROUP and PARENT elements are inserted so that the first
                ' name still lines up with the first entry of the parent and primary-group lists.
                If dump.Contains(check) Then
                    Try
                        Dim starting As String = tResult
                        Dim findRareString As Regex = New Regex("<ENVELOPE>", RegexOptions.Compiled)
                        ' Only the opening tag is matched, and the source is the unflattened
                        ' tResult, so the line breaks elsewhere in the response are kept.
                        Dim result4 As String = findRareString.Replace(starting, "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>")
                        tResult = result4
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try

            Try
                Dim dump As String = Nothing
                dump = tResult
                dump = System.Text.RegularExpressions.Regex.Replace(dump, vbCrLf, "")
                Dim check As String = "</DSPACCINFO> <DSPACCNAME>"
                ' Covers later entries that lack group fields: an account name that follows the
                ' previous entry's DSPACCINFO with no PARENT or PRIMARYGROUP in between gets empty
                ' placeholders. Every occurrence in the text is replaced.
                If dump.Contains(check) Then
                    Try
                        ' Unlike the first pass, the source is the flattened copy. When this
                        ' pattern matches, tResult loses its CR/LF pairs, which XmlDocument does
                        ' not need.
                        Dim starting As String = dump
                        Dim findRareString As Regex = New Regex("</DSPACCINFO> <DSPACCNAME>", RegexOptions.Compiled)
                        Dim result4 As String = findRareString.Replace(starting, "</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>")
                        tResult = result4
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
            End Try

            ' A response of Nothing ends the method with a message. The earlier steps swallow
            ' their own exceptions on it.
            If tResult = Nothing Then
                ' In VB an empty string also compares equal to Nothing, so an empty response ends
                ' here too.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No response received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim starting As String = tResult
                ' Encoded line breaks and &quot; entities are stripped from the text before
                ' parsing. The CR-LF pair comes first in the alternation so that it is removed as
                ' one match. Quote characters are therefore dropped from names and values.
                Dim findRareString As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result4 As String = findRareString.Replace(starting, "")

                tResult = result4
            Catch ex As Exception

            End Try
            Try
                ' Read the contents of the XML file.
                Dim doc As XmlDocument = New XmlDocument()
                Try
                    ' Parsing is tried straight from the in-memory string first.
                    doc.Load(New System.IO.StringReader(tResult))
                Catch ex As Exception
                    ' When direct parsing fails, GetNewXMLFile is given the response, and the
                    ' document is loaded from the fixed test_Db.XML path under pfFolderPath. The
                    ' same path is deleted near the end of the method. If this load also fails,
                    ' the outer catch below shows the error and exits.
                    GetNewXMLFile(tResult)
                    doc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' One ArrayList per output column, each filled in document order. A row is rebuilt
                ' by taking the same index from every list, so a missing or extra node in one list
                ' shifts all later values in that column.
                Dim lv1LedWthPgNames As New ArrayList
                Dim LedWthPgName As String = Nothing
                Dim lv1LedWthPgParent As New ArrayList
                Dim LedWthPgParent As String = Nothing
                Dim lv1LedWthPgPrimaryGroup As New ArrayList
                Dim LedWthPgPrimaryGroup As String = Nothing
                Dim lv1LedWthPgOpening As New ArrayList
                Dim LedWthPgOpening As String = Nothing
                Dim lv1LedWthPgDebit As New ArrayList
                Dim LedWthPgDebit As String = Nothing
                Dim lv1LedWthPgDebitPercentage As New ArrayList
                Dim LedWthPgDebitPercentage As String = Nothing
                Dim lv1LedWthPgCredit As New ArrayList
                Dim LedWthPgCredit As String = Nothing
                Dim lv1LedWthPgCreditPercentage As New ArrayList
                Dim LedWthPgCreditPercentage As String = Nothing
                Dim lv1LedWthPgClosing As New ArrayList
                Dim LedWthPgClosing As String = Nothing

                ' The absolute path "/ENVELOPE" matches only when the root element is ENVELOPE.
                ' Any other root yields no nodes, leaves the grid empty, and leads to the "No
                ' Records Found" sheet.
                Dim RootNodes As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each RootNode As XmlNode In RootNodes
                    ' The account names drive the row count later, so the other lists are meant to
                    ' have one entry per name.
                    Dim lv1LedWthPgNameNodes As XmlNodeList = RootNode.SelectNodes("DSPACCNAME/DSPDISPNAME")
                    For Each lv1LedWthPgNameNode As XmlNode In lv1LedWthPgNameNodes
                        Try
                            LedWthPgName = lv1LedWthPgNameNode.InnerText
                            ' Both branches add the node's text, so each node found adds exactly
                            ' one entry, and an empty name still keeps its slot.
                            If LedWthPgName = "" Then
                                lv1LedWthPgNames.Add("")
                            Else
                                lv1LedWthPgNames.Add(LedWthPgName)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim Row As Integer = 0
                    Dim Column As Integer = 0
                    ' PARENT elements are read directly under ENVELOPE and pair with names only by
                    ' position. The placeholders inserted earlier keep this count equal to the
                    ' name count.
                    Dim lv1LedWthPgParentNodes As XmlNodeList = RootNode.SelectNodes("PARENT")
                    For Each lv1LedWthPgParentNode As XmlNode In lv1LedWthPgParentNodes
                        Try
                            LedWthPgParent = lv1LedWthPgParentNode.InnerText
                            If LedWthPgParent = "" Then
                                lv1LedWthPgParent.Add("")
                            Else
                                lv1LedWthPgParent.Add(LedWthPgParent)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' Same positional pairing as PARENT, relying on the same inserted
                    ' placeholders.
                    Dim lv1LedWthPgPrimaryGroupNodes As XmlNodeList = RootNode.SelectNodes("PRIMARYGROUP")
                    For Each lv1LedWthPgPrimaryGroupNode As XmlNode In lv1LedWthPgPrimaryGroupNodes
                        Try
                            LedWthPgPrimaryGroup = lv1LedWthPgPrimaryGroupNode.InnerText
                            If LedWthPgPrimaryGroup = "" Then
                                lv1LedWthPgPrimaryGroup.Add("")
                            Else
                                lv1LedWthPgPrimaryGroup.Add(LedWthPgPrimaryGroup)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' Opening amounts are kept with their sign, because the sign later decides
                    ' which of two grid cells receives the value.
                    Dim lv1LedWthPgOpeningNodes As XmlNodeList = RootNode.SelectNodes("DSPACCINFO/DSPOPAMT/DSPOPAMTA")
                    For Each lv1LedWthPgOpeningNode As XmlNode In lv1LedWthPgOpeningNodes
                        Try
                            LedWthPgOpening = lv1LedWthPgOpeningNode.InnerText
                            If LedWthPgOpening = "" Then
                                lv1LedWthPgOpening.Add("")
                            Else
                                lv1LedWthPgOpening.Add(LedWthPgOpening)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Dim lv1LedWthPgDebitNodes As XmlNodeList = RootNode.SelectNodes("DSPACCINFO/DSPDRAMT/DSPDRAMTA")
                    For Each lv1LedWthPgDebitNode As XmlNode In lv1LedWthPgDebitNodes
                        Try
                            LedWthPgDebit = lv1LedWthPgDebitNode.InnerText
                            If LedWthPgDebit = "" Then
                                lv1LedWthPgDebit.Add("")
                            Else
                                ' Minus signs are stripped from debit amounts, so "-1,250.00" is
                                ' stored as "1,250.00". Credits are treated the same way below.
                                LedWthPgDebit = LedWthPgDebit.Replace("-", "")
                                lv1LedWthPgDebit.Add(LedWthPgDebit)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' Percentages are read from the DSPPERC child of the debit amount element and
                    ' kept as received.
                    Dim lv1LedWthPgDebitPercentageNodes As XmlNodeList = RootNode.SelectNodes("DSPACCINFO/DSPDRAMT/DSPPERC")
                    For Each lv1LedWthPgDebitPercentageNode As XmlNode In lv1LedWthPgDebitPercentageNodes
                        Try
                            LedWthPgDebitPercentage = lv1LedWthPgDebitPercentageNode.InnerText
                            If LedWthPgDebitPercentage = "" Then
                                lv1LedWthPgDebitPercentage.Add("")
                            Else
                                lv1LedWthPgDebitPercentage.Add(LedWthPgDebitPercentage)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    Dim lv1LedWthPgCreditNodes As XmlNodeList = RootNode.SelectNodes("DSPACCINFO/DSPCRAMT/DSPCRAMTA")
                    For Each lv1LedWthPgCreditNode As XmlNode In lv1LedWthPgCreditNodes
                        Try
                            LedWthPgCredit = lv1LedWthPgCreditNode.InnerText
                            If LedWthPgCredit = "" Then
                                lv1LedWthPgCredit.Add("")
                            Else
                                LedWthPgCredit = LedWthPgCredit.Replace("-", "")
                                lv1LedWthPgCredit.Add(LedWthPgCredit)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    Dim lv1LedWthPgCreditPercentageNodes As XmlNodeList = RootNode.SelectNodes("DSPACCINFO/DSPCRAMT/DSPPERC")
                    For Each lv1LedWthPgCreditPercentageNode As XmlNode In lv1LedWthPgCreditPercentageNodes
                        Try
                            LedWthPgCreditPercentage = lv1LedWthPgCreditPercentageNode.InnerText
                            If LedWthPgCreditPercentage = "" Then
                                lv1LedWthPgCreditPercentage.Add("")
                            Else
                                lv1LedWthPgCreditPercentage.Add(LedWthPgCreditPercentage)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                    ' Closing amounts, like openings, keep their sign for the cell choice made
                    ' when filling the grid.
                    Dim lv1LedWthPgClosingNodes As XmlNodeList = RootNode.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each lv1LedWthPgClosingNode As XmlNode In lv1LedWthPgClosingNodes
                        Try
                            LedWthPgClosing = lv1LedWthPgClosingNode.InnerText
                            If LedWthPgClosing = "" Then
                                lv1LedWthPgClosing.Add("")
                            Else
                                lv1LedWthPgClosing.Add(LedWthPgClosing)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    ' One grid row is added per name node, and each value is written to the row
                    ' just added. When a list is shorter than the name list, the index error is
                    ' swallowed and that cell stays blank.
                    For i As Integer = 0 To lv1LedWthPgNameNodes.Count - 1
                        Dgv_TBLedgersWithGroups.Rows.Add()
                        Try
                            Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(0).Value = lv1LedWthPgNames(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(1).Value = lv1LedWthPgParent(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(2).Value = lv1LedWthPgPrimaryGroup(i)
                        Catch ex As Exception
                        End Try
                        Try
                            ' A signed opening goes to cell 3 with the "-" removed; any other
                            ' opening goes to cell 4. For example, "-500.00" becomes "500.00" in
                            ' cell 3, "750.00" stays in cell 4, and an empty string lands in cell
                            ' 4 as "".
                            If lv1LedWthPgOpening(i).Contains("-") Then
                                Dim strReplace As String = Nothing
                                strReplace = (lv1LedWthPgOpening(i))
                                strReplace = strReplace.Replace("-", "")
                                Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(3).Value = strReplace
                            Else
                                Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(4).Value = lv1LedWthPgOpening(i)
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(5).Value = lv1LedWthPgDebit(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(6).Value = lv1LedWthPgDebitPercentage(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(7).Value = lv1LedWthPgCredit(i)
                        Catch ex As Exception
                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(8).Value = lv1LedWthPgCreditPercentage(i)
                        Catch ex As Exception
                        End Try
                        Try
                            ' Closing amounts are split the same way: signed values go to cell 9
                            ' with the "-" removed, and others go to cell 10.
                            If lv1LedWthPgClosing(i).Contains("-") Then
                                Dim strReplace As String = Nothing
                                strReplace = lv1LedWthPgClosing(i)
                                strReplace = strReplace.Replace("-", "")
                                Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(9).Value = strReplace
                            Else
                                Dgv_TBLedgersWithGroups.Rows(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(10).Value = lv1LedWthPgClosing(i)
                            End If
                        Catch ex As Exception
                        End Try
                    Next

                Next
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Only cells 4 and 5 are reduced to digits and dots here; the other amount cells
                ' keep their text as received. Because each character found is removed everywhere
                ' in the string, "1,250.00" becomes "1250.00".
                For i As Integer = 0 To Dgv_TBLedgersWithGroups.Rows.Count - 1
                    If Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value Is Nothing Then
                    Else
                        ' Any "-" is stripped from cell 4 before the character filter runs.
                        Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value = Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim openingValue As String = CStr(Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value)
                        If openingValue = Nothing Then
                        Else
                            ' The loop walks the string as it was before any removal. Reassigning
                            ' openingValue inside the loop does not change what is enumerated.
                            For Each _letter As Char In openingValue
                                Select Case _letter
                                    Case "0"c To "9"c, "."c
                                        Continue For
                                    Case Else
                                        openingValue = openingValue.Replace(_letter, String.Empty)
                                End Select
                            Next
                        End If
                        Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value = openingValue
                    End If
                    If Dgv_TBLedgersWithGroups.Rows(i).Cells(5).Value Is Nothing Then
                    Else
                        ' Cell 5 holds the debit amount written above, whose minus sign was
                        ' already removed when it was read.
                        Dim closingValue As String = CStr(Dgv_TBLedgersWithGroups.Rows(i).Cells(5).Value)
                        If closingValue = Nothing Then
                        Else
                            For Each _letter As Char In closingValue
                                Select Case _letter
                                    Case "0"c To "9"c, "."c
                                        Continue For
                                    Case Else
                                        closingValue = closingValue.Replace(_letter, String.Empty)
                                End Select
                            Next
                        End If
                        Dgv_TBLedgersWithGroups.Rows(i).Cells(5).Value = closingValue
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Right alignment is set on grid columns 4 and 5, the two columns cleaned to plain
            ' numbers above.
            Dgv_TBLedgersWithGroups.Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Dgv_TBLedgersWithGroups.Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' GFName is set just before the activity-log fields are copied below.
            GlobalVariable1.GFName = "Trans_Ledger"
            Try
                GetCompanyName()
            Catch ex As Exception
            End Try
            ' These shared fields are filled before TCAAT_AddTo_Table(1) runs. The workbook and
            ' sheet names are read before the new sheet is added, so they describe the sheet that
            ' was active when the report started.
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
            ALgReintFld = "Ledgers with Groups"
            GlobalVariable1.TCAAT_AddTo_Table(1)

            ' An empty grid still produces a sheet, holding only a bold "No Records Found" in A1.
            ' In that case Exit Sub skips every later step unless one of those sheet calls throws.
            If Dgv_TBLedgersWithGroups.RowCount = 0 Then
                ' The second positional argument of Worksheets.Add is After, so the new sheet is
                ' placed right after the active one and becomes active itself.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim tFileName = "TB_LedgerWithGroups"
                Try
                    ' The sheet name comes from ListOfSheetNames for the base name. If naming
                    ' fails, the sheet keeps Excel's default name.
                    Dim ListSheetOrder As String = ListOfSheetNames(tFileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListSheetOrder
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                Catch

                End Try
            Else
                ' Same placement as the empty case: a new sheet is added after the active one and
                ' becomes the target of all later ActiveSheet calls.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim FileName = "TB_LedgerWithGroups"
                Try
                    Dim ListSheetOrder As String = ListOfSheetNames(FileName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListSheetOrder
                Catch

                End Try
                Try

                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                ' Row 1 receives the grid's header texts, one per column. The header texts
                ' "Parent" and "Primary_Group" are what the column deletion further down searches
                ' for.
                For columnCount As Integer = 0 To Dgv_TBLedgersWithGroups.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, columnCount + 1) = Dgv_TBLedgersWithGroups.Columns(columnCount).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' The grid is copied without headers, because headers are already in row 1.
                    ' This replaces, and then clears, whatever was on the user's clipboard.
                    Dgv_TBLedgersWithGroups.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_TBLedgersWithGroups.SelectAll()

                    ' Get the clipboard content as unicode text.
                    Dim text As String = TryCast(Dgv_TBLedgersWithGroups.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    ' Send it back to the clipboard as unicode text.
                    Clipboard.SetText(text, TextDataFormat.UnicodeText)
                    ' The paste range starts at A2 and ends at the letter ConvertToLetter returns
                    ' for the column count. Its last row is RowCount + 1; for example, 40 grid
                    ' rows end on row 41, below the header.
                    .Range("A2:" & ConvertToLetter(Dgv_TBLedgersWithGroups.ColumnCount) & Dgv_TBLedgersWithGroups.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' The worksheet COM reference taken above is passed to releaseObject1 once the
                ' paste is done.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes so that the split falls under the header
                ' row and row 1 stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Any column wider than 80 after the autofit is capped at 80, with wrap text
                ' turned on so that long names stay readable.
                For k As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).entirecolumn.WrapText = True

                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1).select
                Next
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
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("K:K").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Try
                    ' Columns 4 to 11 (D to K) are right-aligned after the earlier used-range left
                    ' alignment, so that numbers line up on the right.
                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 9).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 10).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 11).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                Catch ex As Exception

                End Try
            End If

            ' An unchecked box removes every column whose header is "Parent". The scan runs from
            ' column 50 down to 1 so that a deletion only shifts columns that have already been
            ' checked.
            If Chk_Parent.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim rng As Integer
                    For rng = 50 To 1 Step -1
                        With Globals.ThisAddIn.Application
                            If .ActiveSheet.Cells(1, rng).Value = "Parent" Then
                                .ActiveSheet.Columns(rng).Select()
                                .Selection.Delete()
                            End If
                        End With
                    Next rng
                Catch ex As Exception
                End Try
            End If
            ' Same right-to-left removal for "Primary_Group" headers. Together with the Parent
            ' removal, this decides where the primary group sits for the sort below.
            If Chk_PrimaryGroup.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim rng As Integer
                    For rng = 50 To 1 Step -1
                        With Globals.ThisAddIn.Application
                            If .ActiveSheet.Cells(1, rng).Value = "Primary_Group" Then
                                .ActiveSheet.Columns(rng).Select()
                                .Selection.Delete()
                            End If
                        End With
                    Next rng
                Catch ex As Exception
                End Try
            End If
            Globals.ThisAddIn.Application.Cells(1, 1).select

            GlobalVariable1.EndProgressBar()

            Try
                ' Removes the file that the parse fallback may have loaded, so that a later run
                ' cannot pick up old data from it.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' The AutoFilter must exist, because the sort below goes through
                ' Worksheets(sheetName).AutoFilter.Sort. Without it, that access throws and the
                ' sort is skipped by the catch.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try

            Try
                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                EmptyRows()
            Catch ex As Exception
            End Try

            Try
                Dim sheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' The used-range address loses its "$" signs, so "$A$1:$K$41" becomes "A1:K41".
                ' rowsCount counts the header row, so the key ranges end on the last data row when
                ' the used range starts at row 1.
                Dim rangeAddress As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim rowsCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                rangeAddress = rangeAddress.Replace("$", "")
                Globals.ThisAddIn.Application.ActiveSheet.Range(rangeAddress).Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName).AutoFilter.Sort.SortFields.Clear()
                Try
                    If Chk_PrimaryGroup.Checked = True Then
                        ' After the deletions, Primary_Group is in C when Parent is kept and in B
                        ' when Parent is removed. It is added first, so it is the main sort key.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(If(Chk_Parent.Checked = True, "C2:C", "B2:B") & rowsCount), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                    End If
                Catch ex As Exception
                End Try
                Try
                    If Chk_Parent.Checked = True Then
                        ' Parent is always in column B when kept, and it becomes the second key,
                        ' after the primary group.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & rowsCount), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                    End If
                Catch ex As Exception
                End Try
                ' The account name in column A is the last and finest sort key, added whatever the
                ' checkboxes say.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & rowsCount), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(sheetName).AutoFilter.Sort
                    ' Header is set to yes so that row 1 stays in place while the data rows are
                    ' reordered.
                    .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlTopToBottom
                    .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any error not caught by an inner block ends here. This catch turns both alerts and
            ' screen updating back on before showing the message.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub
#End Region

End Class
