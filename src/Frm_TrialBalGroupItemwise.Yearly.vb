' Builds a yearly trial balance on a new Excel worksheet. The form's date pickers, radio buttons
' and check boxes choose one of three export requests: item-wise, grouped detail or grouped
' summary. Response_TallyRequest returns the XML answer, whose amounts are added as rows of
' DGV_Display and then pasted onto the sheet through the clipboard. The request text is also kept
' in GlobalVariable1.gReSecFld, and GFName, set while rows are added, names both the activity-log
' entry and the new sheet. After pasting, the sheet is formatted and loses the balance column
' pairs the user switched off. Most steps sit in their own empty Try blocks, so a failing step is
' skipped silently and the run carries on.
#Disable Warning
Imports System.ComponentModel
Imports System.IO
Imports System.Net.WebRequestMethods
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Reflection
Imports WCR = WINCER_PF.FormFunctions
Imports WINCER_GRD
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports Microsoft.Win32
Imports System.Net.Mime
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Net.Security
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Net.Sockets

Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form
#Enable Warning
#Region "Yearly"
    ''' <summary>
    ''' Takes no parameters and reads every option straight from the form's controls, so those
    ''' controls must be set before the call. Each early Exit Sub returns before Me.Close at the
    ''' bottom and leaves the form open. The outer handler falls through to Me.Close and closes it.
    ''' </summary>
    Private Sub Yearly()
        Try
            ' Screen updating and alerts are off for the run. The connection, parsing, zero-row
            ' and outer handlers turn ScreenUpdating back on before they return, and only the
            ' outer handler also restores DisplayAlerts.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            GlobalVariable1.STartProgressBar()

            ' Only the date parts are compared, so the same day passes even when the times differ.
            ' A reversed range stops here, before any request is built.
            If Dtp_StartDate.Value.Date() > Dtp_EndDate.Value.Date() Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If

            Dim ResponseString As String = Nothing
            ' RequestXML is cleared first, so a Grouped choice with neither Details nor Summary
            ' checked leaves it Nothing instead of reusing an earlier request.
            GlobalVariable1.RequestXML = Nothing
            ' Each option becomes the literal text Yes or No because it is spliced straight into
            ' the request XML as element content. For example, an unchecked Chk_ShowPerc yields
            ' <DSPShowPerc>No</DSPShowPerc>.
            Dim ShowOpBal As String = Nothing
            Dim ShowClBal As String = Nothing
            Dim ShowTrans As String = Nothing
            Dim SHowNetTrans As String = Nothing
            Dim ShowAllAcc As String = Nothing
            Dim ShowPerc As String = Nothing
            If Chk_ShowOpBal.Checked = True Then
                ShowOpBal = "Yes"
            Else
                ShowOpBal = "No"
            End If
            If Chk_ShowClBal.Checked = True Then
                ShowClBal = "Yes"
            Else
                ShowClBal = "No"
            End If
            If Chk_ShowTrans.Checked = True Then
                ShowTrans = "Yes"
            Else
                ShowTrans = "No"
            End If
            If Chk_ShowNetTrans.Checked = True Then
                SHowNetTrans = "Yes"
            Else
                SHowNetTrans = "No"
            End If
            If Chk_ShowAllAcs.Checked = True Then
                ShowAllAcc = "Yes"
            Else
                ShowAllAcc = "No"
            End If
            If Chk_ShowPerc.Checked = True Then
                ShowPerc = "Yes"
            Else
                ShowPerc = "No"
            End If
            ' This inner Try covers building the request, sending it and the first clean-up. Any
            ' exception here is reported as a connection error and ends the run.
            Try
                If Rb_ItemWise.Checked = True Then
                    ' Item-wise sets both ExplodeFlag and IsLedgerWise to Yes. The three request
                    ' strings differ only in these two flags. Dates are written unpadded as
                    ' day/month/year inside quotes, so day 5 of month 4 starts as 5/4/ followed by
                    ' the year.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
    "<SVFROMDATE TYPE=" & CHR(34) & "Date" & CHR(34) & ">" & CHR(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & CHR(34) & "</SVFROMDATE><SVTODATE TYPE=" & CHR(34) & "Date" & CHR(34) & ">" & CHR(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & CHR(34) & "</SVTODATE>" &
    "<DSPShowOpening>" & ShowOpBal & "</DSPShowOpening><DSPShowClosing>" & ShowClBal & "</DSPShowClosing><DSPShowTrans>" & ShowTrans & "</DSPShowTrans><DSPShowNett>" & SHowNetTrans & "</DSPShowNett><DSPShowPerc>" & ShowPerc & "</DSPShowPerc><DSPShowAllAccounts>" & ShowAllAcc & "</DSPShowAllAccounts></STATICVARIABLES>" &
    "<TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Trial Balance" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "Yes" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Grouped.Checked = True Then
                    ' Within Grouped, Details keeps ExplodeFlag Yes with IsLedgerWise No, and
                    ' Summary sets both flags to No. If neither is checked, no branch runs and
                    ' RequestXML stays Nothing.
                    If Rb_Details.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
    "<SVFROMDATE TYPE=" & CHR(34) & "Date" & CHR(34) & ">" & CHR(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & CHR(34) & "</SVFROMDATE><SVTODATE TYPE=" & CHR(34) & "Date" & CHR(34) & ">" & CHR(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & CHR(34) & "</SVTODATE>" &
    "<DSPShowOpening>" & ShowOpBal & "</DSPShowOpening><DSPShowClosing>" & ShowClBal & "</DSPShowClosing><DSPShowTrans>" & ShowTrans & "</DSPShowTrans><DSPShowNett>" & SHowNetTrans & "</DSPShowNett><DSPShowPerc>" & ShowPerc & "</DSPShowPerc><DSPShowAllAccounts>" & ShowAllAcc & "</DSPShowAllAccounts></STATICVARIABLES>" &
    "<TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Trial Balance" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "Yes" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    ElseIf Rb_Summary.Checked = True Then
                        GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
    "<SVFROMDATE TYPE=" & CHR(34) & "Date" & CHR(34) & ">" & CHR(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & CHR(34) & "</SVFROMDATE><SVTODATE TYPE=" & CHR(34) & "Date" & CHR(34) & ">" & CHR(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & CHR(34) & "</SVTODATE>" &
    "<DSPShowOpening>" & ShowOpBal & "</DSPShowOpening><DSPShowClosing>" & ShowClBal & "</DSPShowClosing><DSPShowTrans>" & ShowTrans & "</DSPShowTrans><DSPShowNett>" & SHowNetTrans & "</DSPShowNett><DSPShowPerc>" & ShowPerc & "</DSPShowPerc><DSPShowAllAccounts>" & ShowAllAcc & "</DSPShowAllAccounts></STATICVARIABLES>" &
    "<TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Trial Balance" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD><ADD> SET: IsLedgerWise :" & Chr(34) & "No" & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                    End If
                End If
                Try
                    ' The request text is kept in gReSecFld for the activity log written after
                    ' parsing.
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception
                End Try
                ResponseString = Nothing
                ' Response_TallyRequest receives no arguments, so the request built above reaches
                ' it only through shared state such as GlobalVariable1.RequestXML.
                ResponseString = Response_TallyRequest()
                Try
                    ' Every question mark is removed from the reply, including any inside account
                    ' names. If the reply is Nothing, Replace throws and the empty Catch leaves
                    ' ResponseString as Nothing for the check below.
                    ResponseString = ResponseString.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' On the success path HttpReplace runs twice, here and again just after this
                    ' block, and failures are ignored both times.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' On a connection failure the progress bar is stopped and screen updating restored
                ' before the message. Exit Sub skips Me.Close, so the form stays open.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' In Visual Basic, comparing a String with Nothing also matches the empty string. A
            ' missing or an empty reply therefore both end the run here, with no message and with
            ' the form left open.
            If ResponseString = Nothing Then
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input As String = ResponseString
                ' Strips encoded CR LF pairs, lone encoded CR or LF, and encoded double quotes
                ' from the raw text. The pair is listed first so it is removed as one match. For
                ' example, Cash&#13;&#10;Account becomes CashAccount.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim output As String = regex.Replace(input, "")
                ResponseString = output
            Catch ex As Exception
            End Try
            Try
                ' Control character 5 is not allowed in XML 1.0 text, so it is turned into a space
                ' before loading to keep the parse from failing.
                ResponseString = ResponseString.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim XmlDoc1 As New XmlDocument
                Try
                    ' The reply is parsed from memory first. Only if that fails is it handed to
                    ' GetNewXMLFile, and test_Db.XML under pfFolderPath is loaded instead. A
                    ' failure there lands in the parsing handler below, and the file is deleted
                    ' near the end of a completed run.
                    XmlDoc1.Load(New StringReader(ResponseString))
                Catch ex As Exception
                    GetNewXMLFile(ResponseString)
                    XmlDoc1.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' These holders are declared once outside the loops and reset for each info
                ' element further down.
                Dim GName As String = Nothing
                Dim OPBAlAmt As String = Nothing
                Dim NetBalAmt As String = Nothing
                Dim ClosBalAmt As String = Nothing
                Dim DrAmt As String = Nothing
                Dim CrAmt As String = Nothing
                Dim OPDrAmt As String = Nothing
                Dim OPCrAmt As String = Nothing
                Dim ClosDrAmt As String = Nothing
                Dim ClosCRAmt As String = Nothing
                ' The absolute path /ENVELOPE matches the document root itself. This loop
                ' therefore runs once when the root is ENVELOPE and not at all otherwise, which
                ' adds no rows.
                Dim Xnodes1 As XmlNodeList = XmlDoc1.DocumentElement.SelectNodes("/ENVELOPE")
                For Each Xnode1 As XmlNode In Xnodes1
                    ' i counts DSPACCNAME elements and j counts DSPACCINFO elements, and a row is
                    ' written only where i equals j. This pairs the nth name with the nth info
                    ' element, so the reply must list both kinds in the same order and number.
                    ' With three names, the second (i = 1) meets only the second info element (j =
                    ' 1).
                    Dim i As Integer = 0
                    Dim XDispNameNode As XmlNodeList = Xnode1.SelectNodes("DSPACCNAME")
                    For Each dispnamenode As XmlNode In XDispNameNode
                        Try
                            ' A name element without DSPDISPNAME makes SelectSingleNode return
                            ' Nothing and InnerText throw. The row is then still written, with an
                            ' empty name cell.
                            GName = (dispnamenode.SelectSingleNode("DSPDISPNAME").InnerText)
                        Catch ex As Exception
                            GName = Nothing
                        End Try
                        ' j restarts at zero because the full DSPACCINFO list is scanned again for
                        ' every name, so the work grows with the square of the number of accounts.
                        Dim j As Integer = 0
                        Dim XAccInfoNode1 As XmlNodeList = Xnode1.SelectNodes("DSPACCINFO")
                        For Each Accinfonode1 As XmlNode In XAccInfoNode1
                            ' Amounts are reset per info element so a value missing here is not
                            ' carried over from the previous row. A missing node leaves its value
                            ' Nothing. The later Contains or Replace on Nothing then throws, and
                            ' that cell stays blank.
                            OPBAlAmt = Nothing : NetBalAmt = Nothing : ClosBalAmt = Nothing : DrAmt = Nothing
                            CrAmt = Nothing : OPDrAmt = Nothing : OPCrAmt = Nothing
                            ' The same i = j test is repeated for each layout. With Grouped chosen
                            ' but neither Details nor Summary, no test applies and no row-building
                            ' branch matches, so nothing is added.
                            If Rb_ItemWise.Checked = True Then
                                If i <> j Then
                                    GoTo SkipRow
                                End If
                            ElseIf (Rb_Grouped.Checked = True And Rb_Details.Checked = True) Then
                                If i <> j Then
                                    GoTo SkipRow
                                End If
                            ElseIf (Rb_Grouped.Checked = True And Rb_Summary.Checked = True) Then
                                If i <> j Then
                                    GoTo SkipRow
                                End If
                            End If
                            ' The check boxes decide which amount nodes are read. Both transaction
                            ' boxes give single opening, net and closing amounts. Show
                            ' Transactions alone gives opening, debit, credit and closing. Any
                            ' other combination reads separate debit and credit nodes for opening
                            ' and closing.
                            If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                Try
                                    OPBAlAmt = (Accinfonode1.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                                Try
                                    NetBalAmt = (Accinfonode1.SelectSingleNode("DSPNETTAMT/DSPNETTAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                                Try
                                    ClosBalAmt = (Accinfonode1.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                            ElseIf Chk_ShowTrans.Checked = True Then
                                Try
                                    OPBAlAmt = (Accinfonode1.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                                Try
                                    DrAmt = (Accinfonode1.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                                Try
                                    CrAmt = (Accinfonode1.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                                Try
                                    ClosBalAmt = (Accinfonode1.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                            Else
                                ' In this layout DrAmt and CrAmt hold the opening debit and
                                ' credit. OPDrAmt and OPCrAmt hold the closing debit and credit,
                                ' as their node paths show.
                                Try
                                    DrAmt = (Accinfonode1.SelectSingleNode("DSPOPDRAMT/DSPOPDRAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                                Try
                                    CrAmt = (Accinfonode1.SelectSingleNode("DSPOPCRAMT/DSPOPCRAMTA").InnerText)
                                Catch ex As Exception

                                End Try
                                Try
                                    OPDrAmt = (Accinfonode1.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                                Try
                                    OPCrAmt = (Accinfonode1.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText)
                                Catch ex As Exception
                                End Try
                            End If
                            ' The three layout blocks below fill the grid in the same way and
                            ' differ only in the GFName they set. GFName later names the activity
                            ' entry and, through ListOfSheetNames, the new worksheet.
                            If (Rb_ItemWise.Checked = True) Then
                                ' GFName is assigned only when a row is built, so if none is built
                                ' it keeps whatever value it held before this run.
                                GFName = "TB_Ledger_Yearly"
                                If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                    ' Cell 0 holds the name. Cells 1 and 2 take the opening pair,
                                    ' 3 and 4 the net pair, and 5 and 6 the closing pair. An
                                    ' amount containing a minus sign goes, stripped, to the first
                                    ' cell of its pair; any other amount goes to the second.
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try
                                    Try

                                        ' For example, -1500.00 puts 1500.00 in cell 1 and leaves
                                        ' cell 2 empty, while 2300.00 goes into cell 2 unchanged.
                                        ' Contains finds a minus anywhere in the text, not only at
                                        ' the start.
                                        If OPBAlAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPBAlAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPBAlAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If NetBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = NetBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = NetBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If ClosBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClosBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClosBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                ElseIf Chk_ShowTrans.Checked = True Then
                                    ' With transactions alone, the debit and credit totals go to
                                    ' cells 3 and 4 with every minus removed, so they show as
                                    ' magnitudes. Opening and closing still use the sign-based
                                    ' split.
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        If OPBAlAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPBAlAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPBAlAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = CrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        If ClosBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClosBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClosBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Else
                                    ' With neither transaction option checked, cells 3 and 4 stay
                                    ' empty. Opening debit and credit fill cells 1 and 2, and
                                    ' closing debit and credit fill cells 5 and 6, all with minus
                                    ' signs removed.
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = CrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = OPDrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = OPCrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try
                                End If
                            ElseIf (Rb_Grouped.Checked = True And Rb_Details.Checked = True) Then
                                ' Grouped with Details uses the same cell layout as the item-wise
                                ' block above; only GFName differs.
                                GFName = "TB_GrpDet_Yearly"
                                If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OPBAlAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPBAlAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPBAlAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If NetBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = NetBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = NetBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If ClosBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClosBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClosBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                ElseIf Chk_ShowTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OPBAlAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPBAlAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPBAlAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = CrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        If ClosBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClosBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClosBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Else
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = CrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = OPDrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = OPCrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try
                                End If
                            ElseIf (Rb_Grouped.Checked = True And Rb_Summary.Checked = True) Then
                                ' Grouped with Summary also repeats the item-wise cell layout
                                ' under its own GFName.
                                GFName = "TB_GrpSum_Yearly"
                                If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OPBAlAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPBAlAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPBAlAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If NetBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = NetBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = NetBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try


                                    Try
                                        If ClosBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClosBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClosBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                ElseIf Chk_ShowTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OPBAlAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OPBAlAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OPBAlAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = CrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        If ClosBalAmt.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClosBalAmt.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClosBalAmt
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Else
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = CrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = OPDrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = OPCrAmt.Replace("-", "")
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
' Every info element, written or skipped, advances j here. The GoTo lands inside the loop body, so
' skipped elements still count toward the i = j match.
SkipRow:
                            j += 1
                        Next Accinfonode1
                        ' i advances once per name, after that name's full pass over the info
                        ' list.
                        i += 1
                    Next
                Next

            Catch ex As Exception
                ' A failure while loading or walking the XML ends the run with the exception text.
                ' Rows already added to the grid before the failure remain there.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            'Activity Log
            Try
                ' The activity-log fields are filled before the zero-row check, so a run that
                ' finds no rows still reaches TCAAT_AddTo_Table.
                GetCompanyName()
            Catch ex As Exception

            End Try
            ' GFName holds the value set by the last row built, which names the report layout that
            ' was run.
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld
            Try
                ' Each workbook lookup has its own Try, so a missing active workbook or sheet only
                ' leaves that log field unchanged.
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
            ALgReintFld = "Period-wise"
            TCAAT_AddTo_Table(1)
            ' Because this check follows the logging call, an empty result is still recorded. Exit
            ' Sub skips Me.Close, so the form stays open.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()

                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True

                Exit Sub
            End If

            Dim ExcelCurWB1 As Object
            ' Worksheets.Add with Before omitted and the active sheet passed as After inserts the
            ' new sheet right after it. Excel makes the new sheet active, and every later
            ' ActiveSheet call relies on that.
            ExcelCurWB1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim RenameSheetName As String
            RenameSheetName = GFName
            Try
                Dim ActSheetName As String
                ' The sheet takes the name ListOfSheetNames returns for GFName. If that call or
                ' the rename fails, the sheet keeps Excel's default name and the run continues.
                ActSheetName = ListOfSheetNames(RenameSheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = ActSheetName
            Catch ex As Exception
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim cols As Integer = 0
            ' Row 1 gets the grid's column headers, starting at column A. The column-removal loop
            ' further down matches against these headers.
            For cols = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, cols + 1) = DGV_Display.Columns(cols).HeaderText.ToString
            Next cols
            Dim ExcelCurSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With ExcelCurSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' The grid body moves through the clipboard as Unicode text without headers. This
                ' replaces whatever the user had on the clipboard, and the clipboard is cleared
                ' after pasting.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                Dim s As String
                ' TryCast yields Nothing if the content has no Unicode text. SetText then throws,
                ' and the outer handler reports it.
                s = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(s, TextDataFormat.UnicodeText)
                ' The target starts at A2 because row 1 holds the headers. It ends on row RowCount
                ' + 1, so 120 grid rows fill rows 2 to 121, across as many columns as the grid
                ' has.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' The local reference is not used after ReleaseObject1, and the remaining formatting
            ' goes through ActiveSheet.
            ReleaseObject1(ExcelCurSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop '-4160
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft '-4131
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before setting FreezePanes freezes the rows above it, so the header
            ' row stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' The header row is centred and bolded here. The left alignment applied to row 1
            ' further down overrides this horizontal centring.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter '-4108
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter '-4108
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Any used column wider than 80 is capped at 80 and set to wrap text, so long names
            ' wrap instead of stretching the sheet. Narrower columns keep their autofit width.
            For ColInc As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInc + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInc + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColInc + 1).select
            Next

            'Freeze Header
            FreezeHeaderRow()

            Try
                ' EmpCol and YearlyAcc run after the paste and formatting, each in its own Try, so
                ' a failure in one does not stop the other.
                EmpCol()
            Catch ex As Exception
            End Try

            Try
                YearlyAcc()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Try
                ' Column A is left-aligned and columns B to Z right-aligned so the amounts line
                ' up. Columns past Z keep the earlier left alignment.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The loop runs from column 50 down to 1 so that a deletion shifts only columns
                ' already checked. Scanning upward would skip the column that slides into a
                ' deleted slot. Columns past 50 are never examined.
                For varCol As Integer = 50 To 1 Step -1
                    ' Header text must match exactly, including the _31Mar suffix, and any other
                    ' header is left alone. Opening pairs go when Show Opening is off and closing
                    ' pairs when Show Closing is off. Transaction pairs go only when both
                    ' transaction options are off.
                    If Chk_ShowOpBal.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, varCol).Value = "Op Dr_31Mar" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(varCol).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, varCol).Value = "Op Cr_31Mar" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(varCol).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_ShowClBal.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, varCol).Value = "Cls Dr_31Mar" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(varCol).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, varCol).Value = "Cls Cr_31Mar" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(varCol).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                    If Chk_ShowTrans.Checked = False And Chk_ShowNetTrans.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, varCol).Value = "Trans Dr_31Mar" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(varCol).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, varCol).Value = "Trans Cr_31Mar" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(varCol).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

            EndProgressBar()
            'If File Exist
            Try
                ' The fallback file from the parse step is removed whether or not this run created
                ' it, and a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            Try
                ' On the freshly added sheet this switches AutoFilter on for the region around A1,
                ' giving each header cell a filter button.
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Try
                ' Both calls share one Try, so if HormoniseColName throws, HormoniseWorksheetName
                ' is skipped.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
        Catch ex As Exception
            ' Failures not caught by an inner handler land here. Screen updating and alerts are
            ' restored, and execution then continues to Me.Close, so unlike the early exits this
            ' path closes the form.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            EndProgressBar()
        End Try
        ' Reached after a completed run or after the outer handler. Every earlier Exit Sub returns
        ' before this line.
        Me.Close()

    End Sub
#End Region

End Class
