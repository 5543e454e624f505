' Fetches GST rate setup data from Tally as XML, shows it in the form's grid and then copies the
' grid onto a new, formatted Excel worksheet. On OK it builds a request envelope from the form's
' options and gets the response through Response_TallyRequest. Regex passes then rename and pad
' the response's tags, and the XML is parsed into one grid row per GSTRATENAME element. The run is
' logged through the shared activity-log fields and TCAAT_AddTo_Table, and the grid is pasted into
' a new sheet through the clipboard. Screen updating and alerts are switched off for the whole run
' and switched back on at each exit from the outer Try.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_GSTRates1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the OK button. The form closes only if the run reaches the end of the outer Try or
    ''' its Catch. The early Exit Sub paths (bad dates, connection error, empty response, parse
    ''' error, no rows) leave the form open so the user can change the options.
    ''' </summary>
    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        ' Both settings are turned off here, so every exit path below must set them back to True,
        ' or Excel stays frozen and silent after the form returns.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()
            Dim TallyResponse, StkRate_Type As String
            Dim dtp_SDate, dtp_EDate As Date
            ' Only the date parts are kept, so two picks on the same day compare as equal and pass
            ' the check below.
            dtp_SDate = Dtp_StartDate.Value.Date
            dtp_EDate = Dtp_EndDate.Value.Date

            ' A start date later than the end date is rejected before any request is sent.
            If dtp_SDate > dtp_EDate Then
                EndProgressBar()
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            ' RequestXML is a shared field rather than a local, so it is cleared here. This stops
            ' a request from an earlier run being reused when neither Details nor Summary is
            ' checked.
            TallyResponse = Nothing
            RequestXML = Nothing
            StkRate_Type = Nothing
            ' The rate-wise/group-wise choice becomes the IsGSTRateWise value, "Yes" or "No". If
            ' neither button is checked it stays Nothing and is concatenated as an empty string.
            If Rb_Rate_wise.Checked = True Then
                StkRate_Type = "Yes"
            ElseIf Rb_Group_wise.Checked = True Then
                StkRate_Type = "No"
            End If
            'Processing STk Group
            Try

                ' The gateway option asks for the report without a period. The custom option also
                ' sets SVFROMDATE and SVTODATE. Details or Summary decides ExplodeFlag, "Yes" or
                ' "No".
                If Rb_TallyGateway.Checked = True Then
                    If Rb_Details.Checked = True Then

                        ' Here IsGSTRateWise is sent without quotes while ExplodeFlag is quoted.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST Rate Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST Rate Setup"" ISMODIFY=""Yes""><ADD> SET: " & "IsGSTRateWise :" & StkRate_Type & "</ADD><ADD> SET: " & "ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                    ElseIf Rb_Summary.Checked = True Then
                        ' Of the four request variants, only this gateway summary one wraps the
                        ' IsGSTRateWise value in double quotes (Chr(34)).
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST Rate Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST Rate Setup"" ISMODIFY=""Yes""><ADD> SET: " & "IsGSTRateWise :" & Chr(34) & StkRate_Type & Chr(34) & "</ADD><ADD> SET: " & "ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If

                ElseIf Rb_Custom.Checked = True Then
                    If Rb_Details.Checked = True Then
                        ' The dates are built from Day, Month and Year with no zero padding. Day 5
                        ' of month 4, for example, is sent as "5/4/" followed by the four-digit
                        ' year, in day/month/year order.
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST Rate Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST Rate Setup"" ISMODIFY=""Yes""><ADD> SET: " & "SVFROMDATE :" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</ADD><ADD> SET: " & "SVTODATE :" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</ADD><ADD> SET: " & "IsGSTRateWise :" & StkRate_Type & "</ADD><ADD> SET: " & "ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Summary.Checked = True Then
                        RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GST Rate Setup</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""GST Rate Setup"" ISMODIFY=""Yes""><ADD> SET: " & "SVFROMDATE :" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</ADD><ADD> SET: " & "SVTODATE :" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</ADD><ADD> SET: " & "IsGSTRateWise :" & StkRate_Type & "</ADD><ADD> SET: " & "ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                End If
                Try
                    ' The request text is kept in gReSecFld so it can be copied into the activity
                    ' log as ALgReSecFld further down.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                TallyResponse = Nothing
                ' The whole Tally reply comes back as one string. Everything after this step works
                ' on that string until it is loaded as XML.
                TallyResponse = Response_TallyRequest()
                Try
                    ' Every "?" in the reply is removed. If the reply is Nothing, the
                    ' NullReferenceException is swallowed here and the empty check further down
                    ' ends the run.
                    TallyResponse = TallyResponse.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Any error from building or sending the request ends the run here, with the form
                ' still open and Excel's settings restored.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
DDD:
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' The rate-wise and group-wise branches apply the same eight regex rewrites in the
            ' same order. Their job is to make each record's fields appear as repeated child
            ' elements of ENVELOPE that can be paired up by position. The patterns contain no
            ' regex metacharacters, so each one matches its tag text literally.
            If Rb_Rate_wise.Checked = True Then
                'Replacements
                Try
                    ' An empty GSTITEMOFGRPRATECOUNT is inserted after each group display closing
                    ' tag. This must run before the closing tag is renamed below, because after
                    ' the rename the pattern no longer matches anything.
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTMASTERSTKGRPDISPLAY><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try

                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("<GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                    ' With the insertion done first,
                    ' "<GSTMASTERSTKGRPDISPLAY>A</GSTMASTERSTKGRPDISPLAY>" ends up as
                    ' "<GSTRATENAME>A</GSTRATENAME><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>"
                    ' once this step and the next have run.
                    Dim sOutput As String = regex1.Replace(sInput1, "<GSTRATENAME>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try

                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTRATENAME>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try


                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTITEMOFRATECOUNT>", RegexOptions.Compiled)
                    ' Seven empty field elements are appended after each GSTITEMOFRATECOUNT that
                    ' already exists in the reply. This runs before the next step adds new empty
                    ' GSTITEMOFRATECOUNT elements, so those added elements do not get these
                    ' placeholders.
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTITEMOFRATECOUNT><GSTAPPLFROM></GSTAPPLFROM><GSTHSNCODE></GSTHSNCODE><GSTTAXTYPE></GSTTAXTYPE><IGSTRATE></IGSTRATE><CGSTRATE></CGSTRATE><SGSTRATE></SGSTRATE><GSTADDITIONALCESS></GSTADDITIONALCESS>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try

                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                    ' Rate entries get the same treatment as group entries: an empty count element
                    ' is inserted first, then the open and close tags are renamed to GSTRATENAME.
                    ' Both group and rate entries therefore end up in the single GSTRATENAME list.
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTMASTERITEMSRATE><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try

                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("<GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "<GSTRATENAME>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try

                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTRATENAME>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try
            ElseIf Rb_Group_wise.Checked = True Then
                ' The group-wise branch is a copy of the rate-wise rewrites. Only the parsing
                ' further down differs, in which count element it reads.
                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTMASTERSTKGRPDISPLAY><GSTITEMOFGRPRATECOUNT></GSTITEMOFGRPRATECOUNT>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try

                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("<GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "<GSTRATENAME>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try

                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTMASTERSTKGRPDISPLAY>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTRATENAME>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try


                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTITEMOFRATECOUNT>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTITEMOFRATECOUNT><GSTAPPLFROM></GSTAPPLFROM><GSTHSNCODE></GSTHSNCODE><GSTTAXTYPE></GSTTAXTYPE><IGSTRATE></IGSTRATE><CGSTRATE></CGSTRATE><SGSTRATE></SGSTRATE><GSTADDITIONALCESS></GSTADDITIONALCESS>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try

                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTMASTERITEMSRATE><GSTITEMOFRATECOUNT></GSTITEMOFRATECOUNT>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try
                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("<GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "<GSTRATENAME>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try
                Try
                    Dim sInput1 As String = TallyResponse
                    Dim regex1 As New Regex("</GSTMASTERITEMSRATE>", RegexOptions.Compiled)
                    Dim sOutput As String = regex1.Replace(sInput1, "</GSTRATENAME>")
                    TallyResponse = sOutput
                Catch ex As Exception
                End Try
            End If

            ' In VB, comparing a String to Nothing is true for both Nothing and "". So an empty
            ' reply ends the run here with no message and the form still open.
            If TallyResponse = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try
                Dim sInput As String = TallyResponse  'To get all the Special Charactter check globalfun.HttpReplace
                ' Encoded CR/LF and &quot; entities are deleted rather than converted, so line
                ' breaks and double quotes disappear from field values before parsing.
                Dim regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim sOutput As String = regex.Replace(sInput, "")
                TallyResponse = sOutput
            Catch ex As Exception
            End Try

            Try
                ' With XmlResolver set to Nothing, the loader does not try to fetch external DTDs
                ' or entities named in the reply.
                Dim Doc As XmlDocument = New XmlDocument()
                Doc.XmlResolver = Nothing
                Try
                    ' If the reply does not parse as it stands, GetNewXMLFile is given the text,
                    ' and the document is loaded from test_Db.XML in the WINCER\T_CAAT folder
                    ' instead. If that second load also throws, the outer Catch shows the error
                    ' and exits. The temporary file is deleted near the end of a successful run.
                    Doc.Load(New System.IO.StringReader(TallyResponse))
                Catch ex As Exception
                    GetNewXMLFile(TallyResponse)
                    Doc.Load(pfFolderPath + "\WINCER" + "\" + "T_CAAT" + "\" + "test_Db.XML")
                End Try

                ' Get the /ENVELOPE 
                Dim root As XmlNodeList = Doc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each vnf_Node As XmlNode In root
                    ' Each field is gathered into its own ArrayList in document order. Row n of
                    ' the grid then takes item n from every list, which only lines up if the
                    ' earlier rewrites produced the same number of each element.
                    Dim VSNS_Naration As XmlNodeList = vnf_Node.SelectNodes("GSTRATENAME")
                    Dim strVSN_Naration As String = Nothing
                    Dim strVSN_NarationARR As New ArrayList
                    For Each NarationNode As XmlNode In VSNS_Naration
                        Try
                            strVSN_Naration = NarationNode.InnerText
                            strVSN_NarationARR.Add(strVSN_Naration)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim StrStk_GrpRate_ItemCount As String = Nothing
                    Dim StrStk_GrpRate_ItemName As String = Nothing
                    Dim BatchArray As New ArrayList
                    Dim BatchName As New ArrayList
                    Try
                        ' Column 1 is filled from GSTITEMOFRATECOUNT for rate-wise and from
                        ' GSTITEMOFGRPRATECOUNT for group-wise. The list for the option not chosen
                        ' stays empty.
                        If Rb_Rate_wise.Checked = True Then
                            Dim xmlnodelist6 As XmlNodeList = vnf_Node.SelectNodes("GSTITEMOFRATECOUNT")
                            For Each Node6 As XmlNode In xmlnodelist6
                                Try
                                    StrStk_GrpRate_ItemCount = Node6.InnerText
                                    BatchName.Add(StrStk_GrpRate_ItemCount)
                                Catch ex As Exception
                                End Try
                            Next
                        ElseIf Rb_Group_wise.Checked = True Then
                            Dim xmlnodelist6 As XmlNodeList = vnf_Node.SelectNodes("GSTITEMOFGRPRATECOUNT")
                            For Each Node6 As XmlNode In xmlnodelist6
                                Try
                                    StrStk_GrpRate_ItemName = Node6.InnerText
                                    BatchArray.Add(StrStk_GrpRate_ItemName)
                                Catch ex As Exception
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                    Dim strGST_Applfrom As String = Nothing
                    Dim StrGST_ApplfromARR As New ArrayList
                    Dim xmlnodelist8 As XmlNodeList = vnf_Node.SelectNodes("GSTAPPLFROM")
                    For Each Node7 As XmlNode In xmlnodelist8
                        Try
                            strGST_Applfrom = Node7.InnerText
                            StrGST_ApplfromARR.Add(strGST_Applfrom)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim strGST_HSNCODE As String = Nothing
                    Dim StrGST_HSNCODEARR As New ArrayList
                    Dim xmlnodelist20 As XmlNodeList = vnf_Node.SelectNodes("GSTHSNCODE")
                    For Each Node20 As XmlNode In xmlnodelist20
                        Try
                            strGST_HSNCODE = Node20.InnerText
                            StrGST_HSNCODEARR.Add(strGST_HSNCODE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim strGST_TAXTYPE As String = Nothing
                    Dim StrGST_TAXTYPEARR As New ArrayList
                    Dim xmlnodelist22 As XmlNodeList = vnf_Node.SelectNodes("GSTTAXTYPE")
                    For Each Node22 As XmlNode In xmlnodelist22
                        Try
                            strGST_TAXTYPE = Node22.InnerText
                            StrGST_TAXTYPEARR.Add(strGST_TAXTYPE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim strIGST_RATE As String = Nothing
                    Dim strIGST_TRATEARR As New ArrayList
                    Dim xmlnodelist24 As XmlNodeList = vnf_Node.SelectNodes("IGSTRATE")
                    For Each Node24 As XmlNode In xmlnodelist24
                        Try
                            strIGST_RATE = Node24.InnerText
                            strIGST_TRATEARR.Add(strIGST_RATE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim strCGST_RATE As String = Nothing
                    Dim strCGST_TRATEARR As New ArrayList
                    Dim xmlnodelist26 As XmlNodeList = vnf_Node.SelectNodes("CGSTRATE")
                    For Each Node26 As XmlNode In xmlnodelist26
                        Try
                            strCGST_RATE = Node26.InnerText
                            strCGST_TRATEARR.Add(strCGST_RATE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim strSGST_RATE As String = Nothing
                    Dim strSGST_TRATEARR As New ArrayList
                    Dim xmlnodelist28 As XmlNodeList = vnf_Node.SelectNodes("SGSTRATE")
                    For Each Node28 As XmlNode In xmlnodelist28
                        Try
                            strSGST_RATE = Node28.InnerText
                            strSGST_TRATEARR.Add(strSGST_RATE)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim strGST_ADDTN_CESS As String = Nothing
                    Dim StrGST_ADDTN_CESSARR As New ArrayList
                    Dim xmlnodelist30 As XmlNodeList = vnf_Node.SelectNodes("GSTADDITIONALCESS")
                    For Each Node30 As XmlNode In xmlnodelist30
                        Try
                            strGST_ADDTN_CESS = Node30.InnerText
                            StrGST_ADDTN_CESSARR.Add(strGST_ADDTN_CESS)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The number of GSTRATENAME elements fixes the row count. Each cell is set in
                    ' its own Try, so a list shorter than the name list leaves that cell blank
                    ' (the index error is swallowed) instead of stopping the loop.
                    For cnt = 0 To VSNS_Naration.Count - 1
                        DGV_Display.Rows.Add()
                        Try
                            ' Cells 0 to 8 take name, count, applicable-from, HSN code, tax type,
                            ' IGST, CGST, SGST and additional cess, in that order. This order
                            ' matches the column alignments set on the sheet later.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = strVSN_NarationARR(cnt)
                        Catch ex As Exception
                        End Try
                        Try
                            If Rb_Rate_wise.Checked = True Then
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = BatchName(cnt)
                            ElseIf Rb_Group_wise.Checked = True Then
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = BatchArray(cnt)
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = StrGST_ApplfromARR(cnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = StrGST_HSNCODEARR(cnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = StrGST_TAXTYPEARR(cnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = strIGST_TRATEARR(cnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = strCGST_TRATEARR(cnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = strSGST_TRATEARR(cnt)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = StrGST_ADDTN_CESSARR(cnt)
                        Catch ex As Exception
                        End Try
                    Next
                Next
                ' GFName is the base name for the new sheet and the function name for the activity
                ' log. If neither Details nor Summary is checked, it keeps whatever value it held
                ' before.
                If Rb_Details.Checked = True Then
                    GFName = "GSTRate_Details"
                ElseIf Rb_Summary.Checked = True Then
                    GFName = "GSTRate_Summary"
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Dim Entity As String = Nothing

            Try
                Try
                    ' Logging runs before the empty-grid check, so a run that finds no rows is
                    ' still recorded. All logging failures are swallowed so they never stop the
                    ' export.
                    GetCompanyName()
                Catch ex As Exception
                End Try
                gReReRunStatus = False
                ALgReActualFuncName = GFName
                ' The activity-log fields are shared state that TCAAT_AddTo_Table(1) reads. They
                ' must all be set before that call.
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
                TCAAT_AddTo_Table(1)
            Catch ex As Exception
            End Try
            ' An empty grid ends the run with a message. No sheet has been added yet at this
            ' point, so the workbook is left unchanged.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ' Worksheets.Add makes the new sheet the active one. Every ActiveSheet reference from
            ' here on therefore points at this new sheet.
            Dim objNewSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String = GFName
            Try
                ' ListOfSheetNames turns the base name into the name that is applied. If the
                ' rename throws, the sheet keeps Excel's default name.
                Dim SheetName_Count As String = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetName_Count
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Row 1 gets the grid's column header texts. Grid column d goes to sheet column d + 1.
            For d = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, d + 1) = DGV_Display.Columns(d).HeaderText.ToString
            Next
            Dim objWorksheet, misValue As Object
            objWorksheet = Globals.ThisAddIn.Application.ActiveSheet
            misValue = System.Reflection.Missing.Value
            With objWorksheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The body is copied as Unicode text without headers and pasted starting at A2.
                ' This puts the header row from above directly on top of the data. The range ends
                ' on row RowCount + 1 because row 1 holds the headers; 40 grid rows, for example,
                ' end on row 41.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim CopyData As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' This replaces whatever the user had on the clipboard, and the clipboard is
                ' cleared once the paste is done.
                Clipboard.SetText(CopyData, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With

            releaseObject1(objWorksheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Row 2 is selected just before freezing panes, so the freeze keeps row 1 (the
            ' headers) in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' After autofit, any column wider than 80 is capped at 80 and set to wrap text, so
            ' long names stay readable without very wide columns.
            For x = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, x + 1).select()
            Next
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' Column C holds the applicable-from values (cell index 2) and is right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("F2:I2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' The header row is centred again last, so it is not overridden by the column
                ' alignments set just above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            EndProgressBar()
            Try
                ' The file only exists if the fallback parse path wrote it. It is removed so a
                ' later run cannot load stale data from it.
                If IO.File.Exists(pfFolderPath + "\WINCER" + "\" + "T_CAAT" + "\" + "test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath + "\WINCER" + "\" + "T_CAAT" + "\" + "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter is applied to the region around A1, which puts filter buttons on the
                ' header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception
            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' This catch covers everything not handled inside, including a failed second load and
            ' sheet errors. After the message, execution falls through to Me.Close, so the form
            ' closes in this case.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try
        ' This is reached only after a full run or the outer Catch. The settings are set back
        ' again here in case a path above left them off.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
