' Builds a ledger-wise Trial Balance export request for Tally, reads the XML reply, and loads it
' into the DGV_Display grid. The grid is then copied onto a newly added Excel worksheet, which is
' formatted, trimmed and sorted. InputTabCode runs the whole flow in a fixed order: request text
' into RequestXML and gReSecFld, reply from GlobalVariable1.Response_TallyRequest, string
' clean-up, parsing into parallel ArrayLists, grid rows built by position, an activity-log record,
' then the paste and the sheet work. The form's checkboxes act at two points: balance filters
' blank grid rows, and show/hide boxes delete whole sheet columns by header text. Excel's
' ScreenUpdating is switched off while columns are deleted and set back to True, with
' DisplayAlerts, at the end and in the outer error handler.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_TranwithOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads its options from the form's radio buttons, checkboxes and date pickers, and writes its
    ''' results to DGV_Display and the active Excel workbook; it returns nothing and reports
    ''' problems only through message boxes.
    ''' </summary>
    Private Sub InputTabCode()


        Try
            ' Before each early return below, EndProgressBar is called, and it is called again
            ' once the sheet columns have been trimmed, so the bar started here does not stay
            ' running.
            GlobalVariable1.STartProgressBar()
            'Fetch Data through specified Tally XML Request
            DGV_Display.Rows.Clear()
            Dim OutputXmlDoc As String = Nothing
            ' RequestXML is reset so that, when neither Rb_TallyGateway nor Rb_Custom is checked,
            ' it stays Nothing instead of keeping the text of an earlier call.
            RequestXML = Nothing

            Try
                ' Both branches send the same Export request for the Trial Balance report, with
                ' opening, closing, transaction and percentage display on and net display off. The
                ' only difference is that the custom branch also fixes the period with SVFROMDATE
                ' and SVTODATE, built from the two date pickers as day/month/year without zero
                ' padding, so day 5 is written as 5, not 05.
                If Rb_TallyGateway.Checked = True Then

                    ' The inline TDL modifies the DSP AccLine line so that, for ledger rows of the
                    ' Trial Balance only ($$IsLedger), two option lines each add a field at the
                    ' beginning. TypEField is exported under the XML tag Parent with the ledger's
                    ' parent, and TypFField under PrimaryGroup with its primary group. Rows
                    ' without these tags would leave the PARENT and PRIMARYGROUP lists shorter
                    ' than the name list, which the padding steps further down make up for. The
                    ' report change sets IsLedgerWise to Yes.
                    RequestXML = "<ENVELOPE>" & _
                             "<HEADER>" & _
                             "<VERSION>1</VERSION>" & _
                             "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                             "<TYPE>Data</TYPE>" & _
                             "<ID>Trial Balance</ID>" & _
                             "</HEADER>" & _
                             "<BODY>" & _
                             "<DESC>" & _
                             "<STATICVARIABLES>" & _
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                             "<DSPShowOpening>Yes</DSPShowOpening>" & _
                             "<DSPShowClosing>Yes</DSPShowClosing>" & _
                             "<DSPShowTrans>Yes</DSPShowTrans>" & _
                             "<DSPShowNett>No</DSPShowNett>" & _
                             "<DSPShowPerc>Yes</DSPShowPerc>" & _
                            "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
                             "</STATICVARIABLES>" & _
                             "<TDL>" & _
                             "<TDLMESSAGE>" & _
                             "<LINE NAME=" & Chr(34) & "DSP AccLine" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<OPTIONS>Additional_LineF:$$ContextKeyword=" & Chr(34) & "Trial Balance" & Chr(34) & " and $$IsLedger:#DSPDispName</OPTIONS>" & _
                              "</LINE>" & _
                            "<LINE NAME=" & Chr(34) & "Additional_LineF" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "Yes" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<ADD>Field:At Beginning:TypEField</ADD>" & _
                              "</LINE>" & _
                             "<FIELD NAME=" & Chr(34) & "TypEField" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<USE>Name Field</USE>" & _
                              "<SET>$Parent:Ledger:#DSPDispName</SET>" & _
                              "<XMLTAG>Parent</XMLTAG>" & _
                              "</FIELD>" & _
                             "<LINE NAME=" & Chr(34) & "DSP AccLine" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<OPTIONS>Additional_LineG:$$ContextKeyword=" & Chr(34) & "Trial Balance" & Chr(34) & " and $$IsLedger:#DSPDispName</OPTIONS>" & _
                              "</LINE>" & _
                            "<LINE NAME=" & Chr(34) & "Additional_LineG" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "Yes" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<ADD>Field:At Beginning:TypFField</ADD>" & _
                              "</LINE>" & _
                             "<FIELD NAME=" & Chr(34) & "TypFField" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<USE>Name Field</USE>" & _
                              "<SET>$_PrimaryGroup:Ledger:#DSPDispName</SET>" & _
                              "<XMLTAG>PrimaryGroup</XMLTAG>" & _
                              "</FIELD>" & _
                                "<REPORT NAME=" & Chr(34) & "Trial Balance" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                                "<ADD>" & _
                                "SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & _
                                "</ADD>" & _
                                "</REPORT>" & _
                             "</TDLMESSAGE>" & _
                             "</TDL>" & _
                             "</DESC>" & _
                             "</BODY>" & _
                             "</ENVELOPE>"

               
                ElseIf Rb_Custom.Checked = True Then
                    'Custom Setting
                    RequestXML = "<ENVELOPE>" & _
                             "<HEADER>" & _
                             "<VERSION>1</VERSION>" & _
                             "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                             "<TYPE>Data</TYPE>" & _
                             "<ID>Trial Balance</ID>" & _
                             "</HEADER>" & _
                             "<BODY>" & _
                             "<DESC>" & _
                             "<STATICVARIABLES>" & _
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                             "<SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</SVFROMDATE>" & _
                             "<SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</SVTODATE>" & _
                             "<DSPShowOpening>Yes</DSPShowOpening>" & _
                             "<DSPShowClosing>Yes</DSPShowClosing>" & _
                             "<DSPShowTrans>Yes</DSPShowTrans>" & _
                             "<DSPShowNett>No</DSPShowNett>" & _
                             "<DSPShowPerc>Yes</DSPShowPerc>" & _
                             "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
                             "</STATICVARIABLES>" & _
                             "<TDL>" & _
                             "<TDLMESSAGE>" & _
                             "<LINE NAME=" & Chr(34) & "DSP AccLine" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<OPTIONS>Additional_LineF:$$ContextKeyword=" & Chr(34) & "Trial Balance" & Chr(34) & " and $$IsLedger:#DSPDispName</OPTIONS>" & _
                              "</LINE>" & _
                            "<LINE NAME=" & Chr(34) & "Additional_LineF" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "Yes" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<ADD>Field:At Beginning:TypEField</ADD>" & _
                              "</LINE>" & _
                             "<FIELD NAME=" & Chr(34) & "TypEField" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<USE>Name Field</USE>" & _
                              "<SET>$Parent:Ledger:#DSPDispName</SET>" & _
                              "<XMLTAG>Parent</XMLTAG>" & _
                              "</FIELD>" & _
                             "<LINE NAME=" & Chr(34) & "DSP AccLine" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<OPTIONS>Additional_LineG:$$ContextKeyword=" & Chr(34) & "Trial Balance" & Chr(34) & " and $$IsLedger:#DSPDispName</OPTIONS>" & _
                              "</LINE>" & _
                            "<LINE NAME=" & Chr(34) & "Additional_LineG" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "Yes" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<ADD>Field:At Beginning:TypFField</ADD>" & _
                              "</LINE>" & _
                             "<FIELD NAME=" & Chr(34) & "TypFField" & Chr(34) & " ISMODIFY=" & Chr(34) & "No" & Chr(34) & " ISFIXED=" & Chr(34) & "No" & Chr(34) & " ISINITIALIZE=" & Chr(34) & "No" & Chr(34) & " ISOPTION=" & Chr(34) & "No" & Chr(34) & " ISINTERNAL=" & Chr(34) & "No" & Chr(34) & ">" & _
                              "<USE>Name Field</USE>" & _
                              "<SET>$_PrimaryGroup:Ledger:#DSPDispName</SET>" & _
                              "<XMLTAG>PrimaryGroup</XMLTAG>" & _
                              "</FIELD>" & _
                                "<REPORT NAME=" & Chr(34) & "Trial Balance" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                                "<ADD>" & _
                                "SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & _
                                "</ADD>" & _
                                "</REPORT>" & _
                             "</TDLMESSAGE>" & _
                             "</TDL>" & _
                             "</DESC>" & _
                             "</BODY>" & _
                             "</ENVELOPE>"
                End If

                ' gReSecFld keeps a copy of the request text; it is handed to the activity log as
                ' ALgReSecFld after the grid is filled.
                Try
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try

                OutputXmlDoc = Nothing
                ' The reply comes back as one string. If it is Nothing, the String calls below
                ' throw, their empty Catch blocks swallow the error, and the empty-reply check
                ' further down ends the method.
                OutputXmlDoc = GlobalVariable1.Response_TallyRequest()

                Try
                    ' Removes every question mark anywhere in the reply, markup and data alike, so
                    ' a ledger name containing one shows without it in the grid and on the sheet.
                    OutputXmlDoc = OutputXmlDoc.Replace("?", "")
                Catch ex As Exception

                End Try


                Try
                    ' HttpReplace is called here inside the connection block and again right after
                    ' it, so on a successful request it runs twice; any error from it is ignored
                    ' in both places.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Only failures that escape the inner Try blocks land here, that is, from building
                ' the request text or from Response_TallyRequest itself. The user sees the
                ' message, and the method returns with the form still open.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            Try
                Dim RemoveNewLine As String = Nothing
                RemoveNewLine = OutputXmlDoc
                ' Line breaks are dropped only in this scratch copy so the Contains test can match
                ' across them: a reply that has '<ENVELOPE>', then CRLF, then one space, then
                ' '<DSPACCNAME>' becomes '<ENVELOPE> <DSPACCNAME>' and matches.
                RemoveNewLine = System.Text.RegularExpressions.Regex.Replace(RemoveNewLine, "\r\n", "")

                Dim Valstr As String = "<ENVELOPE> <DSPACCNAME>"
                ' When the first DSPACCNAME comes straight after the root, empty PRIMARYGROUP and
                ' PARENT elements are inserted after the opening ENVELOPE tag. The replacement is
                ' applied to the unmodified reply, so its line breaks survive this step. The
                ' closing tag '</ENVELOPE>' does not contain '<ENVELOPE>', so only the opening tag
                ' is rewritten.
                If RemoveNewLine.Contains(Valstr) Then
                    Try
                        Dim input As String = OutputXmlDoc
                        Dim pattern As New System.Text.RegularExpressions.Regex("<ENVELOPE>", RegularExpressions.RegexOptions.Compiled)
                        Dim substitution As String = "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>"
                        Dim result As String = pattern.Replace(input, substitution)
                        OutputXmlDoc = result
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception

            End Try


            Try
                Dim RemoveNewLine As String = Nothing
                RemoveNewLine = OutputXmlDoc
                RemoveNewLine = System.Text.RegularExpressions.Regex.Replace(RemoveNewLine, "\r\n", "")

                ' Does the same for every DSPACCNAME that directly follows a DSPACCINFO, that is,
                ' one not preceded by its own PRIMARYGROUP and PARENT pair. Each padded account
                ' then adds one empty entry to both of those lists. Unlike the step above, the
                ' result is built from the copy without CRLF pairs, so whenever this pattern is
                ' found the reply carries no CRLF line breaks from here on.
                If RemoveNewLine.Contains("</DSPACCINFO> <DSPACCNAME>") Then
                    Try
                        Dim input As String = RemoveNewLine
                        Dim pattern As New System.Text.RegularExpressions.Regex("</DSPACCINFO> <DSPACCNAME>", RegularExpressions.RegexOptions.Compiled)
                        Dim substitution As String = "</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>"
                        Dim result1 As String = pattern.Replace(input, substitution)
                        OutputXmlDoc = result1
                    Catch ex As Exception

                    End Try
                End If

            Catch ex As Exception

            End Try

            ' A String compared with Nothing in VB is also equal to an empty string, so both a
            ' missing and an empty reply end the method here.
            If OutputXmlDoc = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = OutputXmlDoc
                ' Strips encoded carriage returns, line feeds and &quot; entities from the text.
                ' '&#13;&#10;' is listed first so a CR LF pair is removed as one match, and the
                ' other two alternatives catch lone ones. Text that held &quot; loses its
                ' quotation marks.
                Dim pattern As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegularExpressions.RegexOptions.Compiled)
                Dim substitution As String = ""
                Dim result As String = pattern.Replace(input, substitution)
                OutputXmlDoc = result
            Catch ex As Exception

            End Try


            Try

                ' Character code 5 is not allowed in XML 1.0, so each one is turned into a space;
                ' left in place it would make the Load below throw.
                OutputXmlDoc = OutputXmlDoc.Replace(Chr(5), " ")

            Catch ex As Exception

            End Try

            Try
                Dim DataXMLdoc = New XmlDocument
                Try
                    ' Parses the cleaned text in memory first. If that throws, GetNewXMLFile is
                    ' given the same text, and the document is loaded from test_Db.XML under
                    ' pfFolderPath instead; that file is deleted near the end. If the second load
                    ' also fails, the Catch of this block shows the error and leaves.
                    DataXMLdoc.Load(New IO.StringReader(OutputXmlDoc))
                Catch ex As Exception
                    Call GetNewXMLFile(OutputXmlDoc)
                    DataXMLdoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' Each pair below is an ArrayList that collects one column of values and a scratch
                ' string for the current node. The lists are filled independently and read back by
                ' index, so grid row n takes the n-th entry of every list. They line up only when
                ' each XPath finds one node per account, in the same order.
                Dim rm As New ArrayList
                Dim rmList As String = Nothing
                Dim xs As New ArrayList
                Dim xsList As String = Nothing
                Dim all As New ArrayList
                Dim allList As String = Nothing
                Dim ary As New ArrayList
                Dim aryList As String = Nothing
                Dim DsOPAry As New ArrayList
                Dim Ds_op As String = Nothing
                Dim DsCLPer As New ArrayList
                Dim Ds_CL_Per As String = Nothing
                Dim DgOPAry As New ArrayList
                Dim Dg_op As String = Nothing
                Dim CrCLPer As New ArrayList
                Dim Cl_cr_per As String = Nothing
                Dim CrCLAry As New ArrayList
                Dim CL_cr As String = Nothing

                ' An absolute path evaluated from the document element returns the root itself
                ' when it is named ENVELOPE. The outer loop therefore runs once, or not at all for
                ' another root name, in which case the grid stays empty.
                Dim nodeList1 As System.Xml.XmlNodeList = DataXMLdoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node1 As XmlNode In nodeList1
                    ' Account display names. The count of these nodes, and of no other list,
                    ' decides how many grid rows are added below.
                    Dim nodeList As System.Xml.XmlNodeList = node1.SelectNodes("DSPACCNAME/DSPDISPNAME")
                    For Each node As XmlNode In nodeList

                        Try
                            rmList = node.InnerText
                            If rmList = "" Then
                                rm.Add("")
                            Else
                                rm.Add(rmList)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    Dim ii As Integer = 0
                    Dim i As Integer = 0
                    ' PARENT and PRIMARYGROUP are read as direct children of ENVELOPE, the same
                    ' level at which the empty pairs were inserted. Real and inserted elements
                    ' together make up these lists in document order.
                    Dim nodeList2 As System.Xml.XmlNodeList = node1.SelectNodes("PARENT")
                    For Each node2 As XmlNode In nodeList2

                        Try
                            xsList = node2.InnerText
                            If xsList = "" Then
                                xs.Add("")
                            Else
                                xs.Add(xsList)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodeList4 As System.Xml.XmlNodeList = node1.SelectNodes("PRIMARYGROUP")
                    For Each node4 As XmlNode In nodeList4

                        Try
                            allList = node4.InnerText
                            If allList = "" Then
                                all.Add("")
                            Else
                                all.Add(allList)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' Opening amounts keep their sign here; the minus sign is examined per row
                    ' below to choose between two grid columns.
                    Dim nodeList3 As System.Xml.XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPOPAMT/DSPOPAMTA")
                    For Each node3 As XmlNode In nodeList3

                        Try
                            aryList = node3.InnerText
                            If aryList = "" Then
                                ary.Add("")
                            Else
                                ary.Add(aryList)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' DSPDRAMTA values are stored with every '-' removed, and the DSPCRAMTA loop
                    ' below does the same. Grid cells 5 and 7 therefore hold unsigned text.
                    Dim nodeList5 As System.Xml.XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPDRAMT/DSPDRAMTA")
                    For Each node5 As XmlNode In nodeList5

                        Try
                            Ds_op = node5.InnerText
                            If Ds_op = "" Then
                                DsOPAry.Add("")
                            Else
                                Ds_op = Ds_op.Replace("-", "")
                                DsOPAry.Add(Ds_op)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' DSPPERC under DSPDRAMT, and further down under DSPCRAMT, feed grid cells 6
                    ' and 8. These become sheet columns G and I, which get a percentage format.
                    Dim nodeList6 As System.Xml.XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPDRAMT/DSPPERC")
                    For Each node6 As XmlNode In nodeList6

                        Try
                            Ds_CL_Per = node6.InnerText
                            If Ds_CL_Per = "" Then
                                DsCLPer.Add("")
                            Else
                                DsCLPer.Add(Ds_CL_Per)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodeList7 As System.Xml.XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPCRAMT/DSPCRAMTA")
                    For Each node7 As XmlNode In nodeList7

                        Try
                            Dg_op = node7.InnerText
                            If Dg_op = "" Then
                                DgOPAry.Add("")
                            Else
                                Dg_op = Dg_op.Replace("-", "")
                                DgOPAry.Add(Dg_op)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodeList8 As System.Xml.XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPCRAMT/DSPPERC")
                    For Each node8 As XmlNode In nodeList8

                        Try
                            Cl_cr_per = node8.InnerText
                            If Cl_cr_per = "" Then
                                CrCLPer.Add("")
                            Else
                                CrCLPer.Add(Cl_cr_per)
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    ' DSPCLAMTA values keep their sign, which is used per row to pick cell 9 or
                    ' 10, in the same way as the opening amounts.
                    Dim nodeList9 As System.Xml.XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                    For Each node9 As XmlNode In nodeList9

                        Try
                            CL_cr = node9.InnerText
                            If CL_cr = "" Then
                                CrCLAry.Add("")
                            Else
                                CrCLAry.Add(CL_cr)
                            End If
                        Catch ex As Exception

                        End Try
                    Next


                    ' One grid row is added per DSPDISPNAME. Each cell assignment has its own Try,
                    ' so a list shorter than the name list, where Item throws
                    ' ArgumentOutOfRangeException, only leaves that one cell empty.
                    For icI As Integer = 0 To nodeList.Count - 1
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = rm.Item(icI)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = xs.Item(icI)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = all.Item(icI)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Sign decides the column: '-1500.00' goes to cell 3 as '1500.00',
                            ' while '2500.00' goes to cell 4, leaving the other cell of the pair
                            ' empty. An empty string has no '-' and lands in cell 4.
                            If ary.Item(icI).Contains("-") Then

                                Dim strdblOp As String = Nothing
                                strdblOp = ary.Item(icI)
                                strdblOp = strdblOp.Replace("-", "")
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = strdblOp
                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ary.Item(icI)
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = DsOPAry.Item(icI)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = DsCLPer.Item(icI)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = DgOPAry.Item(icI)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = CrCLPer.Item(icI)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Closing amounts split the same way: with a '-' the value goes to
                            ' cell 9 without the sign, otherwise to cell 10 as it stands.
                            If CrCLAry.Item(icI).Contains("-") Then

                                Dim strCrlPer As String = Nothing
                                strCrlPer = CrCLAry.Item(icI)
                                strCrlPer = strCrlPer.Replace("-", "")

                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = strCrlPer
                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = CrCLAry.Item(icI)
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            ' Balance filters. A row that fails the selected test is not removed;
                            ' its eleven cells are set to empty strings, so it stays in the grid,
                            ' counts in RowCount and is pasted as a blank row. Comparisons with
                            ' Nothing are true for empty strings. If Item throws for a row, the
                            ' filter is skipped and the row is kept.
                            If Me.Chk_ClosingBalanceGreaterZero.Checked = True And Me.Chk_OBGreaterthenZero.Checked = False And Me.Chk_TransGreaterThenZero.Checked = False Then
                                Dim ChkDbClsBal As String = CrCLAry.Item(icI)
                                ' Closing box only: the row is blanked when its DSPCLAMTA value is
                                ' empty.
                                If ChkDbClsBal = Nothing Then
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ""
                                End If
                            ElseIf Me.Chk_ClosingBalanceGreaterZero.Checked = False And Me.Chk_OBGreaterthenZero.Checked = True And Me.Chk_TransGreaterThenZero.Checked = False Then
                                Dim ChkOPbal As String = ary.Item(icI)
                                ' Opening box only: the row is blanked when its DSPOPAMTA value is
                                ' empty.
                                If ChkOPbal = Nothing Then
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ""
                                End If
                            ElseIf Me.Chk_ClosingBalanceGreaterZero.Checked = False And Me.Chk_OBGreaterthenZero.Checked = False And Me.Chk_TransGreaterThenZero.Checked = True Then
                                Dim ChkDRAmt As String = DsOPAry.Item(icI)
                                Dim ChkCRAmt As String = DgOPAry.Item(icI)
                                ' Transactions box only: the row is blanked only when both the
                                ' DSPDRAMTA and DSPCRAMTA values are empty; one non-empty side
                                ' keeps it.
                                If ChkDRAmt = Nothing And ChkCRAmt = Nothing Then
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ""
                                End If
                            ElseIf Me.Chk_ClosingBalanceGreaterZero.Checked = True And Me.Chk_OBGreaterthenZero.Checked = True And Me.Chk_TransGreaterThenZero.Checked = False Then
                                Dim ChkDbClsBal As String = CrCLAry.Item(icI)
                                Dim ChkCrClsBal As String = ary.Item(icI)
                                ' Closing and opening boxes together: the row is blanked only when
                                ' both the closing and the opening values are empty.
                                If ChkDbClsBal = Nothing And ChkCrClsBal = Nothing Then
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ""
                                End If
                            ElseIf Me.Chk_ClosingBalanceGreaterZero.Checked = True Or Me.Chk_OBGreaterthenZero.Checked = True Or Me.Chk_TransGreaterThenZero.Checked = True Then
                                ' Every other combination with at least one box ticked
                                ' (transactions with either balance, or all three) ends up here.
                                ' It blanks the row only when the opening, closing and both
                                ' transaction values are all empty. With no box ticked, no branch
                                ' runs and every row is kept.
                                Dim ChkClAmt As String = CrCLAry.Item(icI)
                                Dim ChkOpAmt As String = ary.Item(icI)
                                Dim ChkCrAmt As String = DsOPAry.Item(icI)
                                Dim ChkDbAmt As String = DgOPAry.Item(icI)

                                If ChkClAmt = Nothing And ChkOpAmt = Nothing And ChkCrAmt = Nothing And ChkDbAmt = Nothing Then
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ""
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ""
                                End If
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


            ' Second pass over the filled grid. Cell 4 loses any '-', and cells 4 and 5 keep only
            ' digits and the decimal point. For Each walks the string as it was when the loop
            ' began, and each Replace removes every copy of an unwanted character at once; for
            ' example, '1,234.50 Dr' becomes '1234.50'.
            Try
                For ImiCOuRows As Integer = 0 To Me.DGV_Display.Rows.Count - 1

                    ' Cells never assigned hold Nothing and are skipped, so they stay empty;
                    ' blanked rows hold an empty string, which passes straight through.
                    If Not DGV_Display.Rows(ImiCOuRows).Cells(4).Value Is Nothing Then
                        DGV_Display.Rows(ImiCOuRows).Cells(4).Value = DGV_Display.Rows(ImiCOuRows).Cells(4).Value.ToString.Replace("-", "")

                        Dim stVar As String = DGV_Display.Rows(ImiCOuRows).Cells(4).Value
                        If stVar <> Nothing Then
                            For Each icha As Char In stVar
                                Select Case icha
                                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "."

                                        Continue For

                                    Case Else

                                        stVar = stVar.Replace(icha, String.Empty)

                                End Select
                            Next
                        End If
                        DGV_Display.Rows(ImiCOuRows).Cells(4).Value = stVar

                    End If

                    If Not DGV_Display.Rows(ImiCOuRows).Cells(5).Value Is Nothing Then
                        Dim stVar As String = DGV_Display.Rows(ImiCOuRows).Cells(5).Value

                        If stVar <> Nothing Then
                            For Each icha As Char In stVar
                                Select Case icha
                                    Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0", "."

                                        Continue For

                                    Case Else

                                        stVar = stVar.Replace(icha, String.Empty)

                                End Select
                            Next
                        End If
                        DGV_Display.Rows(ImiCOuRows).Cells(5).Value = stVar

                    End If

                Next
            Catch ex As Exception

            End Try

            ' Right alignment here affects only the grid; the sheet's own alignment is set
            ' separately after the paste.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName, the company name lookup and the ALgRe fields below feed the activity-log
            ' entry written by TCAAT_AddTo_Table. That call runs before the empty-grid check, so a
            ' run with no rows is logged as well.
            GlobalVariable1.GFName = "Trans_Ledger"

            Try
                GlobalVariable1.GetCompanyName()
            Catch ex As Exception

            End Try

            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            Try
                ' Each workbook detail is read in its own Try. With no active workbook or sheet,
                ' the matching log field keeps its previous value instead of stopping the report.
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

            Call GlobalVariable1.TCAAT_AddTo_Table(1)

            ' Blanked rows still count here, so this message appears only when the reply yielded
            ' no DSPDISPNAME rows at all.
            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If


            'Fetch Listof Sheet Name from Global Module by passing param as Report Name and You will get sheet names
            Dim actsheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            ' Worksheets.Add above inserts the new sheet after the active one, and Excel makes it
            ' the active sheet; every following step works through ActiveSheet for that reason.
            ' The default name is passed through ListOfSheetNames, and if that call or the rename
            ' throws, the sheet keeps the name Excel gave it.
            Dim NewNameOfSheetByCalling As String = "TB_LedgerWithGroups"

            Try
                NewNameOfSheetByCalling = ListOfSheetNames(NewNameOfSheetByCalling)
                Globals.ThisAddIn.Application.ActiveSheet.Name = NewNameOfSheetByCalling
            Catch ex As Exception

            End Try


            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            'Copy HeaderText of Datagridview to First row of excel
            For icol As Integer = 0 To DGV_Display.Columns.Count - 1
                ' Header texts go into row 1, one per grid column in grid order, so grid index n
                ' lands in sheet column n+1 and index 3 is column D. The column deletions further
                ' down find columns by these header texts.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, icol + 1) = DGV_Display.Columns(icol).HeaderText.ToString
            Next

            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                'Copy datas to clipboard

                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' EnableWithoutHeaderText keeps the headers already written out of the copied
                ' text. SelectAll makes GetClipboardContent cover every cell, giving tab-separated
                ' rows that Excel splits into cells on paste. The user's clipboard is overwritten
                ' here and cleared after the paste.
                DGV_Display.SelectAll()

                Dim ClipText As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(ClipText, TextDataFormat.UnicodeText)

                '"Get the clipboard's data, and paste it into wks
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
                ' The target starts at A2 because row 1 holds the headers, so its last row is
                ' RowCount + 1; 40 grid rows fill rows 2 to 41.
                .Paste()
                Clipboard.Clear()
            End With
            ' From here on the code goes back to Globals.ThisAddIn.Application.ActiveSheet for
            ' every step instead of using xlWorkSheet.
            releaseObject1(xlWorkSheet)
            'Change Tab Color
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            'Data Formating

            'Autofit Collumn Width
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            'Alignments Columns 
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            ' Every used cell is first aligned top and left. The header row and the amount columns
            ' get their own alignment later, which overrides this.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            'Freeze header row Code v1.0.0.70
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before setting FreezePanes puts the split above it, so the header
            ' row stays visible while scrolling; A1 is selected again afterwards.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            'Change Header freezed Row Alignmets
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

            'Auto fit column width 
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Dim colAdjust As Object
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so a
            ' long name wraps instead of stretching the column. A column autofitted to 120 ends at
            ' 80 with wrapped cells, while columns at or below 80 keep their autofit width.
            For colAdjust = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colAdjust + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, colAdjust + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colAdjust + 1).select()
            Next
            'Convert Colum
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:K").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select
                ' The percent format shows the stored value multiplied by 100, so a stored 0.125
                ' shows as 12.50%.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Application.Cells refers to the active sheet, so these lines right-align whole
                ' columns D to K, header cells included. This overrides both the left alignment
                ' and the centred header set earlier.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 9).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 10).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 11).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception

            End Try

            Call GlobalVariable1.FreezeHeaderRow()

            ' Show/hide options: each unticked box deletes the matching columns, found by their
            ' header text in row 1. The scan runs from column 50 down to 1 so that deleting a
            ' column shifts only columns already checked; an upward scan would skip the column
            ' that slides into the deleted one's place. Only the first 50 columns are looked at.
            If Chk_ShowOpBal.Checked = True Then
                'nothing
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' ScreenUpdating is turned off before the deletions. It stays off until the
                    ' final lines of the method, or its outer error handler, set it back to True.
                    For I As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Op_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Op_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If

            If Chk_ShowClBal.Checked = True Then
                'nothing
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For I As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Cls_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Cls_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If

            If Chk_ShowTrans.Checked = True Then
                'nothing
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For I As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Trans_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Trans_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If

            If Chk_Percentage.Checked = True Then
                'nothing
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For I As Integer = 50 To 1 Step -1
                        ' Unticking Chk_Percentage removes both percentage columns together,
                        ' Trans_Dr_Perc and Trans_Cr_Perc.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Trans_Dr_Perc" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Trans_Cr_Perc" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If

            If Chk_Parent.Checked = True Then
                'nothing
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For I As Integer = 50 To 1 Step -1
                        ' Deleting Parent shifts Primary_Group from column C to B; the sort step
                        ' below reads Chk_Parent to find it.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            If Chk_PriGroup.Checked = True Then
                'nothing
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For I As Integer = 50 To 1 Step -1
                        ' Primary_Group is deleted when its box is unticked, and the sort step
                        ' checks Chk_PriGroup first, so it never keys on the column that took its
                        ' place.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Primary_Group" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            Globals.ThisAddIn.Application.Cells(1, 1).select

            GlobalVariable1.EndProgressBar()

            Try
                ' Removes the fallback file used when the in-memory parse failed; a missing file
                ' is skipped, and a delete error is ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Turns on AutoFilter for the block around A1 on the fresh sheet. The sort below
                ' goes through AutoFilter.Sort, so without a filter it throws, its Catch swallows
                ' the error, and the sheet stays unsorted.
                Globals.ThisAddIn.Application.Selection.AutoFilter()

            Catch ex As Exception

            End Try


            Try
                HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            'Create to  remove emtpy rows and columns
            Try
                EmptyRows()
            Catch ex As Exception

            End Try

            Try

                'Arrangement of Sort
                Dim shtnme As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' UsedRange.Address comes back in absolute form such as $A$1:$K$41, and removing
                ' the dollar signs gives A1:K41 for the selection. Because the used range starts
                ' in row 1, its row count is also the last data row used by the sort keys.
                Dim Usedrg As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                Dim Nme_RowNumber As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Usedrg = Usedrg.Replace("$", "")
                Globals.ThisAddIn.Application.ActiveSheet.Range(Usedrg).Select()

                ' Old sort keys are cleared so only the keys added below apply, in the order they
                ' are added.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtnme).AutoFilter.Sort.SortFields.Clear()
                Try
                    ' Comparing a Boolean with Nothing tests for False, so this key is added only
                    ' when the box is ticked. Keys are added in the order primary group, B, A,
                    ' which makes the primary group column the first sort level and column A the
                    ' last. The primary group is in column B when the Parent column was deleted.
                    If Chk_PriGroup.Checked = Nothing Then
                        'nothing
                    Else
                        ' With Parent kept, the columns run A name, B Parent, C Primary_Group, so
                        ' for 41 used rows the key is C2:C41.
                        Dim PriGrpCol As String = If(Chk_Parent.Checked, "C", "B")
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtnme).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(PriGrpCol & "2:" & PriGrpCol & Nme_RowNumber), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues _
                      , Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                    End If

                Catch ex As Exception

                End Try

                Try
                    ' Parent is sorted as column B only while it exists. When it was deleted this
                    ' key is skipped, because B then holds whatever column moved into its place.
                    If Chk_Parent.Checked = Nothing Then

                    Else
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtnme).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:" & "B" & Nme_RowNumber), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues _
                  , Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                    End If
                Catch ex As Exception

                End Try

                ' Column A, the account name, is added as the last key in every run, so names are
                ' ordered within equal values of any earlier keys.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtnme).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & "A" & Nme_RowNumber), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues _
                , Order:=Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(shtnme).AutoFilter.Sort
                    ' Header = xlYes keeps row 1 out of the sort; Apply then sorts by the keys in
                    ' the order they were added.
                    .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                    .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Restores Excel's display flags at the end of the normal path; ScreenUpdating was
            ' switched off during the column deletions.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' Any error not handled by the steps above lands here. After the message, execution
            ' continues to Me.Close, as on the normal path.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
        End Try

        ' Reached after the normal path and after the outer Catch, but not after the early Exit
        ' Sub returns, which leave the form open.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub


End Class
