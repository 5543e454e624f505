' Builds a ledger-wise trial balance, with each ledger's parent and primary group, first in the
' form's grid and then on a new Excel worksheet. TB_LedgersWithGroup composes an XML export
' request, with or without a user-chosen period, and gets the response text through
' Response_TallyRequest. It patches that text so every account entry carries PARENT and
' PRIMARYGROUP elements, parses it into parallel lists and joins them by index into grid rows. The
' grid is then pasted via the clipboard onto a sheet inserted after the active one, where it is
' formatted, stripped of unchecked group columns, filtered and sorted. It reads and writes shared
' globals such as RequestXML, gReSecFld, pfFolderPath and the activity-log fields, and it switches
' off Excel alerts and screen updating at the start.
Imports System.Drawing.Color
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SqlClient
Imports Mixpanel
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports outlook = Microsoft.Office.Interop.Outlook
Imports System.IO
Imports System.IO.FileStream
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The whole job runs in one call, and every step works on the active workbook, so the sheet
    ''' that is active at call time decides where the result sheet is inserted. Most steps sit in
    ''' their own Try with an empty Catch, so a failing step is skipped and the run carries on. The
    ''' message-and-exit paths are the Catch around the request, the Catch around parsing and
    ''' filling the grid, and the outer Catch.
    ''' </summary>
    Private Sub TB_LedgersWithGroup()
        ' Alerts are suppressed so Excel prompts do not interrupt sheet insertion, renaming or
        ' column deletion. With screen updating off, the many Select calls below do not redraw the
        ' window.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Call GlobalVariable1.STartProgressBar()
            ' Rows are appended below with Rows.Add, so clearing first keeps the results of an
            ' earlier run from mixing with this one.
            Dgv_TBLedgersWithGroups.Rows.Clear()
            'if start date and End date is given by the user then get only that values.....
            Dim xmlstr1 As String = Nothing

            ' Reset before a request is chosen; if neither Rb_TallyGateway nor Rb_Custom is
            ' checked, it stays Nothing.
            GlobalVariable1.RequestXML = Nothing
            Try
                ' This request carries no SVFROMDATE or SVTODATE, so no period is passed. The
                ' inline TDL modifies DSP AccLine so that Trial Balance lines that are ledgers get
                ' two fields added at the beginning: TypEField holds $Parent under the XML tag
                ' Parent, and TypFField holds $_PrimaryGroup under the tag PrimaryGroup. The
                ' report is also set ledger-wise. Non-ledger lines get neither field, which is why
                ' the response is patched further down.
                If Rb_TallyGateway.Checked Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE>" & _
                                    "<ID>Trial Balance</ID></HEADER>" & _
                                    "<BODY><DESC>" & _
                                    "<STATICVARIABLES>" & _
                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                "<DSPShowOpening>Yes</DSPShowOpening>" & _
                                "<DSPShowClosing>Yes</DSPShowClosing>" & _
                                "<DSPShowTrans>Yes</DSPShowTrans>" & _
                                "<DSPShowNett>No</DSPShowNett>" & _
                                "<DSPShowPerc>Yes</DSPShowPerc>" & _
                                "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
                                    "</STATICVARIABLES>" & _
                               "<TDL><TDLMESSAGE><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                               "<OPTIONS>Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS>" & _
                               "</LINE>" & _
                               "<LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No"">" & _
                               "<ADD>Field:At Beginning:TypEField</ADD>" & _
                               "</LINE>" & _
                               "<FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                              "<USE>Name Field</USE>" & _
                              "<SET>$Parent:Ledger:#DSPDispName</SET>" & _
                              "<XMLTAG>Parent</XMLTAG>" & _
                              "</FIELD>" & _
                              "<LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                              "<OPTIONS>Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS>" & _
                              "</LINE>" & _
                              "<LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No"">" & _
                              "<ADD>Field:At Beginning:TypFField</ADD>" & _
                              "</LINE>" & _
                              "<FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                             "<USE>Name Field</USE>" & _
                             "<SET>$_PrimaryGroup:Ledger:#DSPDispName</SET>" & _
                             "<XMLTAG>PrimaryGroup</XMLTAG>" & _
                             "</FIELD>" & _
                             "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: IsLedgerWise :""Yes""</ADD></REPORT>" & _
                             "</TDLMESSAGE></TDL>" & _
                               "</DESC></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked Then
                    ' Same request as above, plus the period taken from the two date pickers. Day
                    ' and month are written without zero padding, in day/month/year order with a
                    ' four-digit year, and wrapped in double quotes inside the element, so day 5
                    ' of month 3 becomes 5/3 followed by the year. Both requests must be changed
                    ' together when the TDL changes.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE>" & _
                                    "<ID>Trial Balance</ID></HEADER>" & _
                                    "<BODY><DESC>" & _
                                    "<STATICVARIABLES>" & _
                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                                "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE>" & _
                                "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE>" & _
                                "<DSPShowOpening>Yes</DSPShowOpening>" & _
                                "<DSPShowClosing>Yes</DSPShowClosing>" & _
                                "<DSPShowTrans>Yes</DSPShowTrans>" & _
                                "<DSPShowNett>No</DSPShowNett>" & _
                                "<DSPShowPerc>Yes</DSPShowPerc>" & _
                                "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
                                    "</STATICVARIABLES>" & _
                               "<TDL><TDLMESSAGE><LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                               "<OPTIONS>Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS>" & _
                               "</LINE>" & _
                               "<LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No"">" & _
                               "<ADD>Field:At Beginning:TypEField</ADD>" & _
                               "</LINE>" & _
                               "<FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                              "<USE>Name Field</USE>" & _
                              "<SET>$Parent:Ledger:#DSPDispName</SET>" & _
                              "<XMLTAG>Parent</XMLTAG>" & _
                              "</FIELD>" & _
                              "<LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                              "<OPTIONS>Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS>" & _
                              "</LINE>" & _
                              "<LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No"">" & _
                              "<ADD>Field:At Beginning:TypFField</ADD>" & _
                              "</LINE>" & _
                              "<FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                             "<USE>Name Field</USE>" & _
                             "<SET>$_PrimaryGroup:Ledger:#DSPDispName</SET>" & _
                             "<XMLTAG>PrimaryGroup</XMLTAG>" & _
                             "</FIELD>" & _
                             "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: IsLedgerWise :""Yes""</ADD></REPORT>" & _
                             "</TDLMESSAGE></TDL>" & _
                               "</DESC></BODY></ENVELOPE>"

                End If

                Try
                    ' The request text is kept in gReSecFld, which is copied into ALgReSecFld for
                    ' the activity log near the end.
                    GlobalVariable1.gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                xmlstr1 = Nothing

                ' Any exception while getting the response falls to the Catch below, which reports
                ' a connection error and leaves the method.
                xmlstr1 = Response_TallyRequest()

                Try

                    ' Removes every question mark from the response, including any inside ledger
                    ' names. If the response is Nothing, the exception is swallowed here and the
                    ' Nothing check further down ends the run.
                    xmlstr1 = xmlstr1.Replace("?", "")

                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


            Catch ex As Exception
                ' Screen updating is restored before the message box so Excel repaints behind it;
                ' the method then returns without building a sheet.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Try

                Dim myString As String = Nothing
                myString = xmlstr1

                ' CRLF pairs are removed only in this working copy, for the Contains test; the
                ' replacement itself runs on xmlstr1. Each DSPACCNAME must be preceded by one
                ' PRIMARYGROUP and one PARENT element, because the lists filled below are matched
                ' purely by position. When the first entry follows <ENVELOPE> without those
                ' fields, empty placeholders are inserted after every <ENVELOPE> in the text.
                myString = Regex.Replace(myString, "" + vbCrLf + "", "")
                Dim s As String = "<ENVELOPE> <DSPACCNAME>"
                If (myString.Contains(s)) Then
                    Try
                        Dim input As String = xmlstr1
                        Dim pattern As New Regex("<ENVELOPE>", RegexOptions.Compiled)
                        Dim replacement As String = "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>"
                        Dim result As String = pattern.Replace(input, replacement)
                        xmlstr1 = result
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try

            Try

                Dim myString As String = Nothing
                myString = xmlstr1

                myString = Regex.Replace(myString, "" + vbCrLf + "", "")
                ' Same placeholder insertion for each later entry that follows the previous
                ' entry's DSPACCINFO with no group tags. Example: for a first entry Name1 without
                ' tags and a second entry Name2 with parent p2, the PARENT list becomes ["", p2];
                ' without the placeholder it would be [p2], and row 0 would show Name2's parent
                ' beside Name1. This replacement works on the CRLF-stripped text, so when it
                ' matches, xmlstr1 also loses its line breaks.
                If (myString.Contains("</DSPACCINFO> <DSPACCNAME>")) Then
                    Try
                        Dim input As String = myString
                        Dim pattern As New Regex("</DSPACCINFO> <DSPACCNAME>", RegexOptions.Compiled)
                        Dim replacement As String = "</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>"
                        Dim result As String = pattern.Replace(input, replacement)
                        xmlstr1 = result
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception

            End Try


            ' In VB, String '=' treats Nothing and an empty string as equal, so an empty response
            ' also ends the run here after the progress bar is closed.
            If xmlstr1 = Nothing Then
                Call GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = xmlstr1
                ' Removes encoded line breaks and &quot; entities, so quote marks inside ledger
                ' names do not reach the grid.
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim replacement As String = ""
                Dim result As String = pattern.Replace(input, replacement)
                xmlstr1 = result
            Catch ex As Exception

            End Try
            Try

                ' U+0005 is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before parsing.
                xmlstr1 = xmlstr1.Replace(ChrW(&H5), " ")

            Catch ex As Exception

            End Try

            Try
                Dim xm As New XmlDocument
                Try

                    ' The first attempt parses the text in memory.
                    xm.Load(New StringReader(xmlstr1))
                Catch ex As Exception
                    ' If parsing fails, the text is handed to GetNewXMLFile and test_Db.XML under
                    ' pfFolderPath\PRISAREX\T_CAAT is loaded instead. A failure here reaches the
                    ' Catch that shows the message and exits. The same file is deleted after the
                    ' sheet is built.
                    GetNewXMLFile(xmlstr1)
                    xm.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try
                ' There is one ArrayList per grid column. Each is filled on its own from its own
                ' XPath and joined later by index l, so its length and order must match the
                ' DSPDISPNAME list. Empty inner text is stored as "" so that an empty element
                ' still takes a slot.
                Dim ledger_Name As New ArrayList
                Dim ledgerName As String = Nothing
                Dim Parent As New ArrayList
                Dim ParentName As String = Nothing
                Dim PriGroup As New ArrayList
                Dim PriGroupName As String = Nothing
                Dim openingBalance As New ArrayList
                Dim openingBalancedebit As String = Nothing
                Dim debit As New ArrayList
                Dim debitAmount As String = Nothing
                Dim debitPercentage As New ArrayList
                Dim debitPercentage_1 As String = Nothing
                Dim credit As New ArrayList
                Dim creditAmount As String = Nothing
                Dim creditPercentage As New ArrayList
                Dim creditPercentage_1 As String = Nothing
                Dim closingBalance As New ArrayList
                Dim closingBalanceAmount As String = Nothing
                ' The absolute path matches only a document element named ENVELOPE, so this loop
                ' runs at most once. A root with any other name adds nothing, and the run ends
                ' with the No Records Found sheet.
                Dim xn As XmlNodeList = xm.DocumentElement.SelectNodes("/ENVELOPE")
                For Each f1 As XmlNode In xn
                    Dim dsp_Lname As XmlNodeList = f1.SelectNodes("DSPACCNAME/DSPDISPNAME")
                    For Each id As XmlNode In dsp_Lname
                        Try
                            ledgerName = id.InnerText
                            If ledgerName = "" Then
                                ledger_Name.Add("")
                            Else
                                ledger_Name.Add(ledgerName)
                            End If

                        Catch ex As Exception

                        End Try
                    Next
                    Dim abc As Integer = 0
                    Dim abc1 As Integer = 0
                    ' PARENT and PRIMARYGROUP are read as direct children of ENVELOPE, which is
                    ' the level where the placeholders were inserted.
                    Dim Parent_name As XmlNodeList = f1.SelectNodes("PARENT")
                    For Each id As XmlNode In Parent_name
                        Try
                            ParentName = id.InnerText
                            If ParentName = "" Then
                                Parent.Add("")
                            Else
                                Parent.Add(ParentName)
                            End If

                        Catch ex As Exception

                        End Try

                    Next
                    Dim primaryGroup_name As XmlNodeList = f1.SelectNodes("PRIMARYGROUP")
                    For Each id As XmlNode In primaryGroup_name
                        Try
                            PriGroupName = id.InnerText
                            If PriGroupName = "" Then
                                PriGroup.Add("")
                            Else
                                PriGroup.Add(PriGroupName)
                            End If

                        Catch ex As Exception

                        End Try

                    Next

                    ' Opening balance text keeps its sign here; the sign decides its grid column
                    ' later.
                    Dim dspopamta As XmlNodeList = f1.SelectNodes("DSPACCINFO/DSPOPAMT/DSPOPAMTA")
                    For Each id As XmlNode In dspopamta
                        Try
                            openingBalancedebit = id.InnerText
                            If openingBalancedebit = "" Then
                                openingBalance.Add("")
                            Else
                                openingBalance.Add(openingBalancedebit)
                            End If

                        Catch ex As Exception

                        End Try
                    Next

                    ' Debit amounts, and credit amounts further down, have every minus sign
                    ' removed, so they are stored as plain magnitudes.
                    Dim dspdramta As XmlNodeList = f1.SelectNodes("DSPACCINFO/DSPDRAMT/DSPDRAMTA")
                    For Each id As XmlNode In dspdramta
                        Try
                            debitAmount = id.InnerText
                            If debitAmount = "" Then
                                debit.Add("")
                            Else
                                debitAmount = debitAmount.Replace("-", "")
                                debit.Add(debitAmount)
                            End If

                        Catch ex As Exception

                        End Try
                    Next

                    ' Percentages are read from under DSPDRAMT and DSPCRAMT, as requested by
                    ' DSPShowPerc Yes. No placeholder step pads this list, so its positions line
                    ' up with the names only while each entry carries its own DSPPERC.
                    Dim dsppercdr As XmlNodeList = f1.SelectNodes("DSPACCINFO/DSPDRAMT/DSPPERC")
                    For Each id As XmlNode In dsppercdr
                        Try
                            debitPercentage_1 = id.InnerText
                            If debitPercentage_1 = "" Then
                                debitPercentage.Add("")
                            Else

                                debitPercentage.Add(debitPercentage_1)
                            End If

                        Catch ex As Exception

                        End Try
                    Next

                    Dim dspdrcra As XmlNodeList = f1.SelectNodes("DSPACCINFO/DSPCRAMT/DSPCRAMTA")
                    For Each id As XmlNode In dspdrcra
                        Try
                            creditAmount = id.InnerText
                            If creditAmount = "" Then
                                credit.Add("")
                            Else
                                creditAmount = creditAmount.Replace("-", "")
                                credit.Add(creditAmount)
                            End If

                        Catch ex As Exception

                        End Try
                    Next
                    Dim dsppercr As XmlNodeList = f1.SelectNodes("DSPACCINFO/DSPCRAMT/DSPPERC")
                    For Each id As XmlNode In dsppercr
                        Try
                            creditPercentage_1 = id.InnerText
                            If creditPercentage_1 = "" Then
                                creditPercentage.Add("")
                            Else
                                creditPercentage.Add(creditPercentage_1)
                            End If

                        Catch ex As Exception

                        End Try
                    Next
                    Dim dspclamta As XmlNodeList = f1.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each id As XmlNode In dspclamta
                        Try
                            closingBalanceAmount = id.InnerText
                            If closingBalanceAmount = "" Then
                                closingBalance.Add("")
                            Else

                                closingBalance.Add(closingBalanceAmount)
                            End If

                        Catch ex As Exception

                        End Try
                    Next

                    ' The number of rows comes from the count of DSPDISPNAME nodes. Each cell is
                    ' written in its own Try, so if one list is shorter, the index error leaves
                    ' only that cell empty. Grid columns are: 0 name, 1 parent, 2 primary group, 3
                    ' and 4 opening, 5 debit, 6 debit %, 7 credit, 8 credit %, 9 and 10 closing.
                    For l As Integer = 0 To dsp_Lname.Count - 1
                        Dgv_TBLedgersWithGroups.Rows.Add()
                        Try
                            Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(0).Value = ledger_Name.Item(l)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(1).Value = Parent.Item(l)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(2).Value = PriGroup.Item(l)
                        Catch ex As Exception

                        End Try
                        Try
                            ' A value containing '-' goes, with the sign stripped, into column 3;
                            ' any other value goes unchanged into column 4. Example: "-1500.00"
                            ' puts 1500.00 in column 3 and leaves column 4 empty, while "2500.00"
                            ' fills only column 4. ArrayList items are Object, so Contains is
                            ' late-bound to String.Contains.
                            If openingBalance.Item(l).Contains("-") Then
                                Dim openingBalance_1 As String = Nothing
                                openingBalance_1 = openingBalance.Item(l)
                                openingBalance_1 = openingBalance_1.Replace("-", "")
                                Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(3).Value = openingBalance_1
                            Else

                                Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(4).Value = openingBalance.Item(l)
                            End If


                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(5).Value = debit.Item(l)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(6).Value = debitPercentage.Item(l)
                        Catch ex As Exception

                        End Try
                        Try

                            Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(7).Value = credit.Item(l)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(8).Value = creditPercentage.Item(l)
                        Catch ex As Exception

                        End Try
                        Try
                            ' The closing balance uses the same split: values with '-' go unsigned
                            ' into column 9, all others into column 10.
                            If closingBalance.Item(l).Contains("-") Then
                                Dim closingBalance_1 As String = Nothing
                                closingBalance_1 = closingBalance.Item(l)
                                closingBalance_1 = closingBalance_1.Replace("-", "")
                                Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(9).Value = closingBalance_1
                            Else
                                Dgv_TBLedgersWithGroups.Rows.Item(Dgv_TBLedgersWithGroups.RowCount - 1).Cells(10).Value = closingBalance.Item(l)
                            End If

                        Catch ex As Exception

                        End Try

                    Next

                Next
            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Cleans only columns 4 and 5, removing every character other than a digit or '.'.
                ' The loop walks the string as it was when For Each began, and each Replace drops
                ' all copies of that character, so "1,234.50 Dr" becomes "1234.50". A value made
                ' only of such characters ends up as an empty string.
                For i As Integer = 0 To Dgv_TBLedgersWithGroups.Rows.Count - 1
                    If Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value IsNot Nothing Then
                        Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value = Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value.ToString().Replace("-", "")
                        Dim OpeningBal As String = Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value
                        If Not OpeningBal = Nothing Then
                            For Each r As Char In OpeningBal
                                Select Case r
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                        Exit Select
                                    Case Else
                                        ' We found a character to remove. Remove it, then jump out of the Case.
                                        OpeningBal = OpeningBal.Replace(r, String.Empty)
                                        Exit Select
                                End Select
                            Next

                        End If
                        Dgv_TBLedgersWithGroups.Rows(i).Cells(4).Value = OpeningBal
                    End If
                    If Dgv_TBLedgersWithGroups.Rows(i).Cells(5).Value IsNot Nothing Then
                        Dim DEbitAmt As String = Dgv_TBLedgersWithGroups.Rows(i).Cells(5).Value
                        If Not DEbitAmt = Nothing Then
                            For Each r As Char In DEbitAmt
                                Select Case r
                                    Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c
                                        Exit Select
                                    Case Else
                                        ' We found a character to remove. Remove it, then jump out of the Case.
                                        DEbitAmt = DEbitAmt.Replace(r, String.Empty)
                                        Exit Select
                                End Select
                            Next

                        End If
                        Dgv_TBLedgersWithGroups.Rows(i).Cells(5).Value = DEbitAmt
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Right-aligns the two cleaned columns in the grid itself; the sheet gets its own
            ' alignment later.
            Dgv_TBLedgersWithGroups.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Dgv_TBLedgersWithGroups.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


            ' GFName is set before GetCompanyName and then copied into ALgReActualFuncName.
            GFName = "Trans_Ledger"
            Try
                GetCompanyName()
            Catch ex As Exception

            End Try


            ' The ALg* and ActivityLog* globals are filled first because TCAAT_AddTo_Table(1) is
            ' called right after them. Each workbook read is guarded, so without an active
            ' workbook that field keeps its previous value.
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld

            Try
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name()
            Catch ex As Exception

            End Try

            Try
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name()
            Catch ex As Exception

            End Try
            Try
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception

            End Try
            ALgReintFld = "Ledgers with Groups"
            Call TCAAT_AddTo_Table(1)

            ' An empty grid still produces a sheet, holding only a bold "No Records Found" in A1.
            ' When that Try completes, the method returns early, so the column removal, filter,
            ' sort and deletion of test_Db.XML below do not run.
            If Dgv_TBLedgersWithGroups.RowCount = 0 Then
                Dim myxlsheet As Object
                ' Worksheets.Add with Before missing and After set to the active sheet inserts the
                ' new sheet right after it and makes it active. Every later ActiveSheet call
                ' depends on this.
                myxlsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GshtNameStrng As String = "TB_LedgerWithGroups"
                Try

                    Dim RegGshtName As String
                    'Declare a String to Insert a formatted Value of SheetName 
                    RegGshtName = GlobalVariable1.ListOfSheetNames(GshtNameStrng)

                    'Rename the Inserted Sheet
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & RegGshtName
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    Call GlobalVariable1.EndProgressBar()
                    Exit Sub

                Catch ex As Exception

                End Try
            Else
                Dim myxlsheet As Object
                myxlsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim GshtNameStrng As String = "TB_LedgerWithGroups"
                ' If ListOfSheetNames or the rename fails, the sheet keeps the name Excel gave it
                ' and the export goes on.
                Try
                    'Declare a String to Store the SheetName without special Character's
                    Dim RegGshtName As String
                    'Declare a String to Insert a formatted Value of SheetName 
                    RegGshtName = GlobalVariable1.ListOfSheetNames(GshtNameStrng)

                    'Rename the Inserted Sheet
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & RegGshtName
                Catch ex As Exception

                End Try

                Try
                    Call GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try
                Dim i1 As Integer
                ' Row 1 receives the grid header texts, so the sheet's column order is the grid's.
                ' The later deletions look for the headers Parent and Primary_Group written here.
                For i1 = 0 To Dgv_TBLedgersWithGroups.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i1 + 1) = Dgv_TBLedgersWithGroups.Columns(i1).HeaderText.ToString
                Next
                ' Formatting Excel Header
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim share As Object = xlWorkSheet
                share.Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid's own copy gives tab-separated text of all selected cells without
                ' headers. That text is put on the clipboard as Unicode and pasted starting at A2,
                ' under the header row. Whatever the user had on the clipboard is replaced and
                ' then cleared.
                Dgv_TBLedgersWithGroups.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                Dgv_TBLedgersWithGroups.SelectAll()

                Dim DataObj As DataObject = Dgv_TBLedgersWithGroups.GetClipboardContent()

                Dim DataString As String = TryCast(DataObj.GetData(DataFormats.UnicodeText), String)

                'Set the text to the clipboard so we can paste it into excel
                System.Windows.Forms.Clipboard.SetText(DataString, System.Windows.Forms.TextDataFormat.UnicodeText)

                ' The target runs from column A to the column for ColumnCount, and from row 2 to
                ' RowCount + 1. With 11 columns and 40 rows it is A2:K41, provided
                ' ConvertToLetter(11) returns K.
                share.Range("A2:" & ConvertToLetter(Dgv_TBLedgersWithGroups.ColumnCount) & Dgv_TBLedgersWithGroups.RowCount + 1, misValue).Select()

                share.Paste()
                Call System.Windows.Forms.Clipboard.Clear()

                share = Nothing

                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = excel.XlHAlign.xlHAlignLeft


                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' text grows the rows instead of the column.
                For col As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
                Next

                '************************NumberFormat********************************************************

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
                ' The percent format shows the stored value times 100, so a cell holding 0.125
                ' displays as 12.50%.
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
                    ' Right-aligns columns D through K on the sheet, overriding the left alignment
                    ' applied to the used range above.
                    Globals.ThisAddIn.Application.Cells(1, 4).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 5).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 6).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 7).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 8).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 9).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 10).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 11).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try

            End If


            ' When Parent is not wanted, the header row is scanned from column 50 down to column
            ' 1, and any column headed Parent is deleted. Going right to left means a deletion
            ' never shifts a column that is still to be checked. Only the first 50 columns are
            ' examined.
            If Chk_Parent.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells().Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim usedColumnCount As Integer = 50

                    For i As Integer = usedColumnCount To 1 Step -1
                        Dim columnCell = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i)

                        If columnCell.Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            ' Same removal for Primary_Group. Both deletions must come before the sort, because
            ' the sort's key columns depend on which of the two columns remain.
            If Chk_PrimaryGroup.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells().Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim usedColumnCount As Integer = 50

                    For i As Integer = usedColumnCount To 1 Step -1
                        Dim columnCell = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i)

                        If columnCell.Value = "Primary_Group" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            Globals.ThisAddIn.Application.Cells(1, 1).select
            Call GlobalVariable1.EndProgressBar()
            Try
                ' Removes the fallback file that may have been written during parsing.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter over the data, which the sort below relies on. The sort goes
                ' through Worksheet.AutoFilter.Sort, and with no active filter that property is
                ' Nothing and the sort step falls into its Catch.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Try
                ' Header and sheet-name adjustments and EmptyRows run before the sort, so the used
                ' range read next already reflects them.
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception

            End Try
            Try
                EmptyRows()

            Catch ex As Exception

            End Try
            Try
                Dim ActSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' UsedRange.Address is absolute, for example $A$1:$K$41, and stripping '$' gives
                ' A1:K41. RowCnt includes the header row, so key ranges such as A2:A41 end at the
                ' last data row when the used range starts in row 1.
                Dim adView As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim RowCnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                adView = adView.Replace("$", "")
                Globals.ThisAddIn.Application.ActiveSheet.Range("" & adView & "").Select()
                ' Sort keys are added in priority order: Primary_Group first, then Parent, then
                ' the ledger name in A. Primary_Group sits in column C when Parent is kept and
                ' moves to B when Parent was deleted. With both boxes checked the keys are C, B,
                ' A; with neither checked, only A.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & ActSheet & "").AutoFilter.Sort.SortFields.Clear()
                Try
                    If Chk_PrimaryGroup.Checked = True Then
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & ActSheet & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("" & If(Chk_Parent.Checked, "C2:C", "B2:B") & CInt(RowCnt) & "" & ""), _
           SortOn:=excel.XlSortOn.xlSortOnValues, Order:=excel.XlSortOrder.xlAscending, DataOption:=excel.XlSortDataOption.xlSortNormal)
                    End If
                Catch ex As Exception
                End Try
                Try
                    If Chk_Parent.Checked = True Then
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & ActSheet & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("" & "B2:B" & CInt(RowCnt) & "" & ""), _
           SortOn:=excel.XlSortOn.xlSortOnValues, Order:=excel.XlSortOrder.xlAscending, DataOption:=excel.XlSortDataOption.xlSortNormal)
                    End If
                Catch ex As Exception
                End Try


                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & ActSheet & "").AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("" & "A2:A" & CInt(RowCnt) & "" & ""), _
           SortOn:=excel.XlSortOn.xlSortOnValues, Order:=excel.XlSortOrder.xlAscending, DataOption:=excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & ActSheet & "").AutoFilter.Sort
                    ' All keys sort ascending on values. The first row is treated as a header,
                    ' case is ignored, and xlPinYin is the sort method used by Apply.
                    .Header = excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = excel.Constants.xlBoth
                    .SortMethod = excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Any error not handled by an inner Try ends here, and alerts and screen updating are
            ' turned back on before the message is shown.
            Call GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call GlobalVariable1.EndProgressBar()

        End Try
    End Sub
End Class
