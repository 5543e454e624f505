' Builds an XML export request for a stock summary from the form's check boxes, radio buttons and
' date pickers, obtains the reply from a parameterless request function, and turns that reply into
' rows of DGV_Display. The reply is first cleaned as plain text: tags are renamed for the
' item-wise detailed layout, and encoded line breaks, quote entities, question marks and one
' control character are removed so that XmlDocument can load it, with a file-based fallback when
' loading from the string fails. Each DSPACCNAME name node is paired by position with a DSPSTKINFO
' figures node, and sixteen grid cells are filled, with the signs of the amount columns adjusted.
' The run is recorded through the shared activity-log fields, and the grid is then copied through
' the clipboard onto a new worksheet after the active one, which is formatted, filtered and
' renamed. Excel screen updating, alerts and the progress bar are switched off at the start, and
' every early exit restores them before returning.
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.IO
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_StockSummaryItemwiseGroup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass. The many nested Try blocks mean a failure in a single
    ''' field leaves a blank cell or skips one step. A failure in the request and reply, in parsing,
    ''' or in an unguarded Excel call ends the run with a message.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            ' Turned off while the sheet is built. Each Exit Sub path below sets both settings
            ' back to True before returning, so any new early exit has to restore them as well.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The progress bar is started before validation, so the date check and every later
            ' exit must call EndProgressBar to close it.
            Call STartProgressBar()
            ' Only the calendar dates are compared, so a start and end on the same day pass. The
            ' check runs for both source options, although only the custom option puts the dates
            ' into the request.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' lStrReply carries the raw reply text through every cleanup step until it is handed
            ' to XmlDocument.
            Dim lStrReply As String
            lStrReply = Nothing
            ' RequestXML is a shared field and is not passed to the request function as an
            ' argument. It is cleared here so that, when none of the radio combinations below
            ' matches, it holds Nothing rather than an earlier run's request.
            RequestXML = Nothing
            ' Each flag holder below receives the literal Yes or No that is placed inside a
            ' STATICVARIABLES element of the request.
            Dim lStrCstr As String
            lStrCstr = Nothing
            Dim lStr2Cstr As String
            lStr2Cstr = Nothing

            Dim lStr4Cstr As String
            lStr4Cstr = Nothing
            Dim lStr6Cstr As String
            lStr6Cstr = Nothing
            Dim lStrGCstr As String
            lStrGCstr = Nothing

            ' The mapping is Chk_ShowAllAcs to DSPShowAllAccounts, Chk_ShowOpBal to
            ' DSPShowOpening, Chk_ShowInward to DSPShowInwards, Chk_ShowOutwards to
            ' DSPShowOutwards and Chk_ShowProfit to ShowConsumption.
            If Chk_ShowAllAcs.Checked = True Then
                lStrCstr = "Yes"
            Else
                lStrCstr = "No"
            End If
            If Chk_ShowOpBal.Checked = True Then
                lStr2Cstr = "Yes"
            Else
                lStr2Cstr = "No"
            End If


            If Chk_ShowInward.Checked = True Then
                lStr4Cstr = "Yes"
            Else
                lStr4Cstr = "No"
            End If
            If Chk_ShowOutwards.Checked = True Then
                lStr6Cstr = "Yes"
            Else
                lStr6Cstr = "No"
            End If
            If Chk_ShowProfit.Checked = True Then
                lStrGCstr = "Yes"
            Else
                lStrGCstr = "No"
            End If


            ' Any exception raised while building the request or fetching the reply lands in the
            ' catch at the end of this block. That catch shows a connection error prefix with the
            ' exception text and ends the run.
            Try
                ' Eight request strings are possible: the source option (gateway or custom) times
                ' the layout (item-wise or grouped) times the depth (details or summary). Details
                ' sets ExplodeFlag to Yes and summary sets it to No; item-wise sets IsItemWise to
                ' Yes and grouped sets it to No. The gateway variants carry no SVFROMDATE or
                ' SVTODATE, so the date pickers only change the custom variants.
                If Rb_TallyGateway.Checked = True Then

                    If Rb_ItemWise.Checked = True Then
                        If Rb_Details.Checked = True Then
                            ' Example: gateway, item-wise and details with only the
                            ' opening-balance box checked gives DSPShowOpening Yes and the other
                            ' four flags No. The TDL REPORT modification then adds ExplodeFlag Yes
                            ' and IsItemWise Yes.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>" & lStrCstr & "</DSPShowAllAccounts><DSPShowOpening>" & lStr2Cstr & "</DSPShowOpening><DSPShowInwards>" & lStr4Cstr & "</DSPShowInwards><DSPShowOutwards>" & lStr6Cstr & "</DSPShowOutwards><ShowConsumption>" & lStrGCstr & "</ShowConsumption></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""Yes""</ADD><ADD> SET: IsItemWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        ElseIf Rb_Summary.Checked = True Then
                            ' For summary depth only ExplodeFlag changes, to No. The five Yes/No
                            ' flags are inserted exactly as in the detailed variant.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>" & lStrCstr & "</DSPShowAllAccounts><DSPShowOpening>" & lStr2Cstr & "</DSPShowOpening><DSPShowInwards>" & lStr4Cstr & "</DSPShowInwards><DSPShowOutwards>" & lStr6Cstr & "</DSPShowOutwards><ShowConsumption>" & lStrGCstr & "</ShowConsumption></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: IsItemWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        End If
                    ElseIf Rb_Grouped.Checked = True Then
                        If Rb_Details.Checked = True Then
                            ' For the grouped layout IsItemWise becomes No, while ExplodeFlag
                            ' stays Yes for details.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>" & lStrCstr & "</DSPShowAllAccounts><DSPShowOpening>" & lStr2Cstr & "</DSPShowOpening><DSPShowInwards>" & lStr4Cstr & "</DSPShowInwards><DSPShowOutwards>" & lStr6Cstr & "</DSPShowOutwards><ShowConsumption>" & lStrGCstr & "</ShowConsumption></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""Yes""</ADD><ADD> SET: IsItemWise :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        ElseIf Rb_Summary.Checked = True Then
                            ' Grouped summary sets both TDL flags to No. It is the only gateway
                            ' variant whose REPORT additions contain no Yes.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>" & lStrCstr & "</DSPShowAllAccounts><DSPShowOpening>" & lStr2Cstr & "</DSPShowOpening><DSPShowInwards>" & lStr4Cstr & "</DSPShowInwards><DSPShowOutwards>" & lStr6Cstr & "</DSPShowOutwards><ShowConsumption>" & lStrGCstr & "</ShowConsumption></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: IsItemWise :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        End If
                    End If


                ElseIf Rb_Custom.Checked = True Then


                    ' Covers the same four combinations as the gateway branch, with SVFROMDATE and
                    ' SVTODATE added inside STATICVARIABLES after ShowConsumption.
                    If Rb_ItemWise.Checked = True Then
                        If Rb_Details.Checked = True Then

                            ' Dates are built as day/month/year from the pickers' numeric parts
                            ' with no zero padding, so single-digit days and months appear as one
                            ' digit. The element carries TYPE="Date", and any change to the order
                            ' of the parts changes what is sent.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>" & lStrCstr & "</DSPShowAllAccounts><DSPShowOpening>" & lStr2Cstr & "</DSPShowOpening><DSPShowInwards>" & lStr4Cstr & "</DSPShowInwards><DSPShowOutwards>" & lStr6Cstr & "</DSPShowOutwards><ShowConsumption>" & lStrGCstr & "</ShowConsumption><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""Yes""</ADD><ADD> SET: IsItemWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        ElseIf Rb_Summary.Checked = True Then
                            ' Custom item-wise summary sends the same period elements as the
                            ' detailed variant, with ExplodeFlag set to No.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>" & lStrCstr & "</DSPShowAllAccounts><DSPShowOpening>" & lStr2Cstr & "</DSPShowOpening><DSPShowInwards>" & lStr4Cstr & "</DSPShowInwards><DSPShowOutwards>" & lStr6Cstr & "</DSPShowOutwards><ShowConsumption>" & lStrGCstr & "</ShowConsumption><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: IsItemWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                        End If
                    ElseIf Rb_Grouped.Checked = True Then
                        If Rb_Details.Checked = True Then
                            ' Custom grouped details sends the period elements with ExplodeFlag
                            ' Yes and IsItemWise No.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>" & lStrCstr & "</DSPShowAllAccounts><DSPShowOpening>" & lStr2Cstr & "</DSPShowOpening><DSPShowInwards>" & lStr4Cstr & "</DSPShowInwards><DSPShowOutwards>" & lStr6Cstr & "</DSPShowOutwards><ShowConsumption>" & lStrGCstr & "</ShowConsumption><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""Yes""</ADD><ADD> SET: IsItemWise :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"


                        ElseIf Rb_Summary.Checked = True Then

                            ' Custom grouped summary sends both TDL flags as No, with the period
                            ' attached.
                            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Stock Summary</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowAllAccounts>" & lStrCstr & "</DSPShowAllAccounts><DSPShowOpening>" & lStr2Cstr & "</DSPShowOpening><DSPShowInwards>" & lStr4Cstr & "</DSPShowInwards><DSPShowOutwards>" & lStr6Cstr & "</DSPShowOutwards><ShowConsumption>" & lStrGCstr & "</ShowConsumption><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Stock Summary"" ISMODIFY=""Yes""><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: IsItemWise :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                        End If
                    End If
                End If


                ' This is the initial report name. Each row-writing branch below overwrites GFName
                ' with a layout-specific name, which later selects the sheet name and is written
                ' to the activity log.
                GFName = "Stock Summary"

                ' gReMaxVal receives the start picker's displayed text and gReMinVal the end
                ' picker's displayed text. Neither field is read again in this method.
                gReMaxVal = Dtp_StartDate.Text
                gReMinVal = Dtp_EndDate.Text
                Try
                    ' gReSecFld keeps the exact request text. It is copied to ALgReSecFld for the
                    ' activity-log entry after parsing.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try
                lStrReply = Nothing
                ' This call is made only after RequestXML has been set. Its return value is the
                ' reply text that every later cleanup and parsing step works on.
                lStrReply = Response_TallyRequest()
                Try
                    ' Removes every question mark from the reply. A Nothing reply makes Replace
                    ' throw; the exception is swallowed and lStrReply stays Nothing, which the
                    ' empty-reply check further down then catches.
                    lStrReply = lStrReply.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    ' HttpReplace takes no arguments and its failures are ignored. It is called
                    ' once here, inside the connection-error handler, and once more right after
                    ' that handler.
                    Call HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception

                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try

            ' Only the item-wise detailed layout renames SSBATCHNAME to DSPACCNAME and SSGODOWN to
            ' DSPDISPNAME. The parse below reads only DSPACCNAME elements that are direct children
            ' of ENVELOPE and takes their DSPDISPNAME child as the row name. Renamed elements at
            ' that level are therefore paired by position with DSPSTKINFO nodes like any other
            ' name.
            If Rb_ItemWise.Checked = True And Rb_Details.Checked = True Then
                Try
                    Dim lStrFindStr, lStrReplString, lStrResultStr As String
                    lStrFindStr = lStrReply
                    lStrReplString = "<SSBATCHNAME>"
                    ' The pattern contains no regex metacharacters, so this acts as a plain
                    ' literal replace of every occurrence. RegexOptions.Compiled builds a new
                    ' compiled regex each time this block runs.
                    Dim newStr As Regex = New Regex(lStrReplString, RegexOptions.Compiled)
                    lStrResultStr = newStr.Replace(lStrFindStr, "<DSPACCNAME>")
                    lStrReply = lStrResultStr
                Catch ex As Exception

                End Try

                Try
                    Dim lStrFindStr, lStrReplString, lStrResultStr As String
                    lStrFindStr = lStrReply
                    lStrReplString = "</SSBATCHNAME>"
                    Dim newStr As Regex = New Regex(lStrReplString, RegexOptions.Compiled)
                    ' Opening and closing tags are replaced in separate passes. If only one of the
                    ' pair were renamed, the text would no longer be well-formed and the string
                    ' load would fail.
                    lStrResultStr = newStr.Replace(lStrFindStr, "</DSPACCNAME>")
                    lStrReply = lStrResultStr
                Catch ex As Exception

                End Try

                Try
                    Dim lStrFindStr, lStrReplString, lStrResultStr As String
                    lStrFindStr = lStrReply
                    ' SSGODOWN gets the same treatment. Where it sits under a renamed element, it
                    ' becomes the DSPDISPNAME child whose text is read as the row name.
                    lStrReplString = "<SSGODOWN>"
                    Dim newStr As Regex = New Regex(lStrReplString, RegexOptions.Compiled)
                    lStrResultStr = newStr.Replace(lStrFindStr, "<DSPDISPNAME>")
                    lStrReply = lStrResultStr
                Catch ex As Exception

                End Try

                Try
                    Dim lStrFindStr, lStrReplString, lStrResultStr As String
                    lStrFindStr = lStrReply
                    lStrReplString = "</SSGODOWN>"
                    Dim newStr As Regex = New Regex(lStrReplString, RegexOptions.Compiled)
                    lStrResultStr = newStr.Replace(lStrFindStr, "</DSPDISPNAME>")
                    lStrReply = lStrResultStr
                Catch ex As Exception

                End Try

            End If
            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string. Both a missing reply and an empty reply end the run here with a message.
            If lStrReply = Nothing Then
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("No data was received from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim lStrFindStr, lStrReplString, lStrResultStr As String
                lStrFindStr = lStrReply
                ' Removes encoded carriage returns, line feeds and &quot; entities from the raw
                ' text while they are still literal entities. Multi-line names collapse onto one
                ' line, and quote marks vanish from names entirely.
                lStrReplString = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim newStr As Regex = New Regex(lStrReplString, RegexOptions.Compiled)
                ' The alternation tries the two-entity pair first, so a CR LF pair is removed as
                ' one match. Because the replacement is empty, words on either side of a line
                ' break join with no space: Steel&#10;Rod becomes SteelRod.
                lStrResultStr = newStr.Replace(lStrFindStr, "")
                lStrReply = lStrResultStr
            Catch ex As Exception

            End Try
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, so it is turned
                ' into a space before loading. Without this step the string load would throw and
                ' the file fallback would be tried.
                lStrReply = lStrReply.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Dim lXmlDoc As XmlDocument
            Try


                lXmlDoc = New XmlDocument()
                'Creates a new XML document
                Try
                    lXmlDoc.Load(New StringReader(lStrReply))
                    'Loads the XML document from the specified string
                Catch ex As Exception
                    ' When the string cannot be loaded, GetNewXMLFile is given the reply and the
                    ' document is then loaded from the fixed path under pfFolderPath. That file is
                    ' deleted near the end of a successful run. If this second load also fails,
                    ' the outer handler shows the exception message and ends the run.
                    GetNewXMLFile(lStrReply)
                    lXmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End Try

                ' lXmlNodes holds the ENVELOPE root, and lXmlChildNodes holds that root's
                ' DSPACCNAME children.
                Dim lXmlNode As XmlNode
                Dim lXmlNodes As XmlNodeList
                Dim lXmlChildNodes As XmlNodeList

                ' These holders are declared once for the whole parse. The name holder is cleared
                ' for each name node and the figure holders for each info node, so a missing
                ' element leaves a blank.
                Dim lStrFieldName1 As String
                lStrFieldName1 = Nothing

                Dim lStrFieldName2 As String
                lStrFieldName2 = Nothing
                Dim lStrFieldName3 As String
                lStrFieldName3 = Nothing
                Dim lStrFieldName5 As String
                lStrFieldName5 = Nothing
                Dim lStrFieldName7 As String
                lStrFieldName7 = Nothing

                Dim lStrFieldName10 As String
                lStrFieldName10 = Nothing
                Dim lStrFieldName11 As String
                lStrFieldName11 = Nothing
                Dim lStrFieldName12 As String
                lStrFieldName12 = Nothing
                Dim lStrFieldName13 As String
                lStrFieldName13 = Nothing
                Dim lStrFieldName14 As String
                lStrFieldName14 = Nothing
                Dim lStrFieldName15 As String
                lStrFieldName15 = Nothing
                Dim lStrFieldName16 As String
                lStrFieldName16 = Nothing
                Dim lStrFieldName17 As String
                lStrFieldName17 = Nothing
                Dim lStrFieldName18 As String
                lStrFieldName18 = Nothing
                Dim lStrFieldName19 As String
                lStrFieldName19 = Nothing
                Dim lStrFieldName20 As String
                lStrFieldName20 = Nothing

                ' The absolute path /ENVELOPE matches only when the root element is ENVELOPE. Any
                ' other root gives an empty list, so no rows are written and the run ends at the
                ' No Records check.
                lXmlNodes = lXmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each lXmlNode In lXmlNodes
                    ' slno is the position of the current DSPACCNAME among its siblings, counted
                    ' from 0 within each ENVELOPE.
                    Dim slno As Integer = 0
                    lXmlChildNodes = lXmlNode.SelectNodes("DSPACCNAME")
                    ' For each name node, every DSPSTKINFO child of ENVELOPE is scanned again, and
                    ' only the one at the same position is written, so names and figures are
                    ' paired purely by sibling order. Example with names A, B and info nodes X, Y:
                    ' for A (slno 0), X has slno1 0 and is written, then Y has slno1 1 and is
                    ' skipped. For B (slno 1), X is skipped and Y is written, giving rows A-X and
                    ' B-Y.
                    For Each lXmlChildNode As XmlNode In lXmlChildNodes
                        lStrFieldName1 = Nothing
                        Try
                            ' A name node without DSPDISPNAME leaves lStrFieldName1 empty.
                            lStrFieldName1 = lXmlChildNode.SelectSingleNode("DSPDISPNAME").InnerText

                        Catch ex As Exception

                        End Try
                        ' slno1 counts the DSPSTKINFO nodes seen for this name. It is incremented
                        ' only at the labels line1 to line4, which both the writing path and the
                        ' skip path reach.
                        Dim slno1 As Integer = 0
                        Dim lXmlNodes1 As XmlNodeList

                        ' The list is selected again from ENVELOPE for every name, so the scan
                        ' repeats once per name. Info nodes beyond the number of names are never
                        ' written, and names beyond the number of info nodes get no row.
                        lXmlNodes1 = lXmlNode.SelectNodes("DSPSTKINFO")
                        For Each lXmlChildNode1 As XmlNode In lXmlNodes1


                            ' Jumps to the label inside the branch that matches the current layout
                            ' and depth, which skips reading and writing this info node but still
                            ' advances slno1. If neither button of a radio pair is checked, no
                            ' GoTo fires and the branches below write nothing either.
                            If Rb_ItemWise.Checked = True And Rb_Details.Checked = True Then
                                If slno <> slno1 Then
                                    GoTo line1

                                End If
                            ElseIf Rb_ItemWise.Checked = True And Rb_Summary.Checked = True Then
                                If slno <> slno1 Then
                                    GoTo line2

                                End If
                            ElseIf Rb_Grouped.Checked = True And Rb_Details.Checked = True Then
                                If slno <> slno1 Then
                                    GoTo line3

                                End If
                            ElseIf Rb_Grouped.Checked = True And Rb_Summary.Checked = True Then
                                If slno <> slno1 Then
                                    GoTo line4

                                End If
                            End If

                            lStrFieldName10 = Nothing
                            lStrFieldName11 = Nothing
                            lStrFieldName12 = Nothing
                            lStrFieldName13 = Nothing
                            lStrFieldName14 = Nothing
                            lStrFieldName15 = Nothing
                            lStrFieldName16 = Nothing
                            lStrFieldName17 = Nothing
                            lStrFieldName18 = Nothing
                            lStrFieldName19 = Nothing
                            lStrFieldName20 = Nothing
                            lStrFieldName2 = Nothing
                            lStrFieldName3 = Nothing
                            lStrFieldName5 = Nothing
                            lStrFieldName7 = Nothing
                            ' Each figure is read by a path relative to the DSPSTKINFO node. When
                            ' the element is absent, SelectSingleNode returns Nothing and reading
                            ' InnerText throws; the swallowed exception leaves the holder as
                            ' Nothing.
                            Try
                                lStrFieldName10 = lXmlChildNode1.SelectSingleNode("DSPSTKOP/DSPOPQTY").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName11 = lXmlChildNode1.SelectSingleNode("DSPSTKOP/DSPOPRATE").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName12 = lXmlChildNode1.SelectSingleNode("DSPSTKOP/DSPOPAMTA").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName13 = lXmlChildNode1.SelectSingleNode("DSPSTKIN/DSPINQTY").InnerText

                            Catch ex As Exception

                            End Try

                            Try
                                lStrFieldName14 = lXmlChildNode1.SelectSingleNode("DSPSTKIN/DSPINRATE").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName15 = lXmlChildNode1.SelectSingleNode("DSPSTKIN/DSPDRAMTA").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName16 = lXmlChildNode1.SelectSingleNode("DSPSTKOUT/DSPOUTQTY").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName17 = lXmlChildNode1.SelectSingleNode("DSPSTKOUT/DSPOUTRATE").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName18 = lXmlChildNode1.SelectSingleNode("DSPSTKOUT/DSPNETTCRAMTA").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName19 = lXmlChildNode1.SelectSingleNode("DSPSTKOUT/DSPCONSAMT").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName20 = lXmlChildNode1.SelectSingleNode("DSPSTKOUT/DSPGPAMT").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                ' lStrFieldName2 is reused here for the gross-profit percentage
                                ' from DSPGPPERC, not for a name.
                                lStrFieldName2 = lXmlChildNode1.SelectSingleNode("DSPSTKOUT/DSPGPPERC").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                ' Closing quantity, rate and value come from DSPSTKCL. The value,
                                ' in lStrFieldName7, later has its sign inverted.
                                lStrFieldName3 = lXmlChildNode1.SelectSingleNode("DSPSTKCL/DSPCLQTY").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName5 = lXmlChildNode1.SelectSingleNode("DSPSTKCL/DSPCLRATE").InnerText

                            Catch ex As Exception

                            End Try
                            Try
                                lStrFieldName7 = lXmlChildNode1.SelectSingleNode("DSPSTKCL/DSPCLAMTA").InnerText

                            Catch ex As Exception

                            End Try

                            ' The four branches differ only in the name they give GFName. Each
                            ' adds one grid row and fills cells 0 to 15 in the same order, so any
                            ' column change has to be made in all four. Cell 0 is the name, 1 to 3
                            ' opening, 4 to 6 inward, 7 to 9 outward, 10 DSPCONSAMT, 11 DSPGPAMT,
                            ' 12 DSPGPPERC and 13 to 15 closing figures.
                            If Rb_ItemWise.Checked = True Then

                                If Rb_Details.Checked = True Then
                                    GFName = "Stock_Ledgerwise_Det"
                                    ' Rows.Add appends at the end, so RowCount - 1 addresses the
                                    ' new row in every assignment below. This relies on the grid
                                    ' not keeping a user new-row line after the last row.
                                    DGV_Display.Rows.Add()


                                    Try
                                        ' Cell 0 gets the DSPDISPNAME text of the paired name
                                        ' node, or stays blank if that element was absent.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = lStrFieldName1

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = lStrFieldName10
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = lStrFieldName11
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        ' The opening value is shown without its minus sign,
                                        ' because Replace removes every hyphen: -2500.00 becomes
                                        ' 2500.00. A Nothing value throws, which leaves the cell
                                        ' blank.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = lStrFieldName12.Replace("-", "")

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lStrFieldName13
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lStrFieldName14
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' The inward value from DSPDRAMTA loses its sign in the
                                        ' same way as the opening value.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = lStrFieldName15.Replace("-", "")

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = lStrFieldName16
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = lStrFieldName17
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        ' The outward value from DSPNETTCRAMTA is also written
                                        ' with its sign removed.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = lStrFieldName18.Replace("-", "")

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' The consumption amount from DSPCONSAMT has its sign
                                        ' removed. Gross profit and its percentage, in the next
                                        ' two cells, keep their signs.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = lStrFieldName19.Replace("-", "")


                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = lStrFieldName20
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = lStrFieldName2

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Closing quantity and rate are written as received; only
                                        ' the closing value is sign-adjusted.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = lStrFieldName3
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = lStrFieldName5
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' The closing value has its sign inverted rather than
                                        ' stripped: -1500.00 becomes 1500.00, 1500.00 becomes
                                        ' -1500.00, and an empty string stays empty. A Nothing
                                        ' value makes Contains throw, so a missing closing value
                                        ' leaves the cell unset.
                                        If lStrFieldName7.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = lStrFieldName7.Replace("-", "")

                                        Else
                                            If lStrFieldName7 = "" Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ""

                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = "-" & lStrFieldName7

                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

' Both the writing path and the skip GoTo land here, so the position counter advances once per
' info node, whether or not that node was written.
line1:
                                    slno1 = slno1 + 1

                                ElseIf Rb_Summary.Checked = True Then


                                    ' Uses the same cell layout as the detailed branch. Only the
                                    ' name stored in GFName differs, and that name later picks the
                                    ' sheet name.
                                    GFName = "Stock_Ledgerwise_Sum"

                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = lStrFieldName1

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = lStrFieldName10
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = lStrFieldName11
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = lStrFieldName12.Replace("-", "")

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lStrFieldName13
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lStrFieldName14
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = lStrFieldName15.Replace("-", "")

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = lStrFieldName16
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = lStrFieldName17
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = lStrFieldName18.Replace("-", "")

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = lStrFieldName19.Replace("-", "")


                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = lStrFieldName20
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = lStrFieldName2

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = lStrFieldName3
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = lStrFieldName5
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Sign inversion works as in the item-wise detailed
                                        ' branch. Keep the four copies in step when changing it.
                                        If lStrFieldName7.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = lStrFieldName7.Replace("-", "")

                                        Else
                                            If lStrFieldName7 = "" Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ""

                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = "-" & lStrFieldName7

                                            End If
                                        End If


                                    Catch ex As Exception

                                    End Try

' Skip target for the item-wise summary layout; it advances slno1 in the same way as line1.
line2:
                                    slno1 = slno1 + 1
                                End If
                            ElseIf Rb_Grouped.Checked = True Then

                                If Rb_Details.Checked = True Then
                                    ' Grouped detailed rows set GFName to Stock_Group_Details, the
                                    ' name later passed to ListOfSheetNames.
                                    GFName = "Stock_Group_Details"
                                    DGV_Display.Rows.Add()


                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = lStrFieldName1

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = lStrFieldName10
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = lStrFieldName11
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = lStrFieldName12.Replace("-", "")

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lStrFieldName13
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lStrFieldName14
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = lStrFieldName15.Replace("-", "")

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = lStrFieldName16
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = lStrFieldName17
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = lStrFieldName18.Replace("-", "")

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = lStrFieldName19.Replace("-", "")


                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = lStrFieldName20
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = lStrFieldName2

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = lStrFieldName3
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = lStrFieldName5
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' The closing value is inverted in the same way here: a
                                        ' negative value loses its hyphen, a positive one gains
                                        ' one, and empty stays empty.
                                        If lStrFieldName7.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = lStrFieldName7.Replace("-", "")

                                        Else
                                            If lStrFieldName7 = "" Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ""

                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = "-" & lStrFieldName7

                                            End If
                                        End If


                                    Catch ex As Exception

                                    End Try

' Skip target for the grouped detailed layout.
line3:
                                    slno1 = slno1 + 1

                                ElseIf Rb_Summary.Checked = True Then

                                    ' Grouped summary rows set GFName to Stock_Group_Sum. The
                                    ' cells are filled exactly as in the other three branches.
                                    GFName = "Stock_Group_Sum"

                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = lStrFieldName1

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = lStrFieldName10
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = lStrFieldName11
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = lStrFieldName12.Replace("-", "")

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = lStrFieldName13
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = lStrFieldName14
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = lStrFieldName15.Replace("-", "")

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = lStrFieldName16
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = lStrFieldName17
                                    Catch ex As Exception

                                    End Try
                                    Try

                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = lStrFieldName18.Replace("-", "")

                                    Catch ex As Exception

                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = lStrFieldName19.Replace("-", "")


                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = lStrFieldName20
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = lStrFieldName2

                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = lStrFieldName3
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = lStrFieldName5
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If lStrFieldName7.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = lStrFieldName7.Replace("-", "")

                                        Else
                                            If lStrFieldName7 = "" Then
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = ""

                                            Else
                                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = "-" & lStrFieldName7

                                            End If
                                        End If


                                    Catch ex As Exception

                                    End Try

' Skip target for the grouped summary layout.
line4:
                                    slno1 = slno1 + 1
                                End If

                            End If

                        Next
                        ' Advances the name position for the next DSPACCNAME, whether or not a row
                        ' was written for this one.
                        slno = slno + 1
                    Next
                Next

            Catch ex As Exception
                ' Any failure while loading or walking the document ends the run here. Rows
                ' already added to the grid are left in place.
                Call EndProgressBar()

                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' This warning shows the raw exception message, unlike the connection-error path,
                ' which adds a prefix.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try

                Try
                    ' Failures in the company-name lookup are ignored so that the activity-log
                    ' entry is still written.
                    Call GetCompanyName()
                Catch ex As Exception

                End Try


                ' The ALg fields are filled from this run before TCAAT_AddTo_Table is called: the
                ' layout name, gReFirstFld as it stands, and the request text. The active workbook
                ' name, sheet name and path follow.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                Try
                    ' Each workbook property is read in its own Try. If a read fails, that field
                    ' keeps whatever it held before, and the other reads and the log write still
                    ' happen.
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
                ALgReintFld = "Stock Summary"

                ' The log entry is written before the empty-result check, so a run that finds no
                ' rows is still logged.
                Call TCAAT_AddTo_Table(1)
            Catch ex As Exception

            End Try
            ' Nothing is exported when the grid is empty; the message ends the run with the Excel
            ' settings restored.
            If DGV_Display.RowCount = 0 Then
                Call EndProgressBar()

                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            ' Worksheets.Add, with its first argument omitted and the active sheet as its second,
            ' places the new sheet after the active one. Excel then makes the new sheet active,
            ' which every ActiveSheet call below relies on.
            Dim wsheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim MstFn As String = GFName
            ' The sheet is named Mst_ plus whatever ListOfSheetNames returns for GFName. If the
            ' rename throws, for instance because that name is already used in the workbook, the
            ' sheet keeps Excel's default name.
            Try
                Dim lSname As String = ListOfSheetNames(MstFn)
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & lSname
            Catch ex As Exception
            End Try


            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets the grid's header texts, one per column. These texts are what the
            ' Comma-style loop further down matches against.
            For i As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString
            Next

            ' xlWorkSheet and lWsheet refer to the same sheet object. Both are typed Object, so
            ' their members are called late-bound, and a misspelt member name fails only at run
            ' time.
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            Dim lWsheet As Object = xlWorkSheet

            lWsheet.Range("A1", misValue).EntireRow.Font.Bold = True


            ' Header text is left out of the copy because row 1 already holds the headers. The
            ' data is pasted from A2, so its columns line up under them.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            ' Asking for UnicodeText gives rows separated by line breaks and cells separated by
            ' tabs, which Excel splits into cells when pasted. Setting the clipboard replaces the
            ' user's clipboard contents, and the Clear after pasting leaves it empty.
            Dim lStr As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(lStr, TextDataFormat.UnicodeText)

            ' The paste range runs from A2 to the last grid column in row RowCount + 1. With 120
            ' rows the address ends in row 121, and the column letter comes from ConvertToLetter
            ' applied to the column count.
            lWsheet.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
            lWsheet.Paste()
            Clipboard.Clear()
            lWsheet = Nothing
            releaseObject1(xlWorkSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Columns are autofitted here and again after the header row is realigned. The width
            ' cap below works on that second result.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' With row 2 selected, FreezePanes fixes the rows above it, so the header row stays
            ' visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Row 1 is centred here, but a later step sets the whole row back to left alignment,
            ' and that later step decides the final header alignment.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Columns that autofit wider than 80 character widths are capped at 80 and set to
            ' wrap. Long item names then grow in height instead of width.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()

            Next

            ' FreezeHeaderRow runs outside any Try, so a failure there ends in the method's outer
            ' handler after the sheet has already been filled.
            Call FreezeHeaderRow()

            Try
                EmpCol()
            Catch ex As Exception

            End Try

            Try
                ' Columns A to C are left aligned and D to Z right aligned, as whole columns.
                ' Columns beyond Z keep the earlier left alignment.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Scans the header cells from column 50 down to 1 and gives the Comma style to
                ' each column whose heading is one of the listed rate, value, consumption or
                ' profit headings. Columns with other headings, and any past column 50, are left
                ' alone. Matching is exact text, and it runs before HormoniseColName, so it sees
                ' the grid's own header texts.
                For j As Integer = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Op Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Op Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Inwards Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Inwards Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Outwards Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Outwards Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Outwards Cons" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Outwards Grs Profit" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Cls Rate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Cls Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If

                Next



                ' Screen updating was switched off again at the start of this block and is turned
                ' back on here. If the block throws, it is restored only at the end of the method.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                ' Row 1 ends up left aligned, overriding the centring applied earlier.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try


            Call EndProgressBar()

            Try
                ' Deletes the fallback file if it exists, whether or not the fallback load was
                ' used in this run.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' AutoFilter on A1 applies to the region around that cell, which on the new sheet
                ' is the header row and the pasted data.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                ' Column and sheet names are adjusted last, after the styling that matched on
                ' header text. Failures are ignored, and a failure in the first call skips the
                ' second.
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The form is closed before the Excel settings are restored. The two lines after it
            ' still run, because Close does not end this method.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Catches anything that no inner block handled, such as a failure while creating or
            ' formatting the worksheet, then restores the settings and shows the exception text.
            Call EndProgressBar()

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Call EndProgressBar()

        End Try
    End Sub

End Class
