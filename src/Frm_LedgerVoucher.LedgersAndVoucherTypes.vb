' Fills the ledger and voucher-type selection form with data read from Tally while Excel is the
' host. LoadValidLedger sends an XML trial-balance request and copies the ledger names into lst,
' Chk_SelectLedger and the autocomplete combo box. Ext_AllLedger sends a voucher-type statistics
' request for the chosen date range. LoadVchType reads voucher types through an ODBC data source
' into a temporary worksheet and then fills Chk_Ext_VchType from that sheet. Each XML request is
' placed in GlobalVariable1.RequestXML before Response_TallyRequest is called with no arguments.
' Excel ScreenUpdating and DisplayAlerts are turned off at the start and are set back to True on
' the exit paths.
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Drawing.Color
Imports Microsoft.Win32
Imports System.Resources
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Globalization.DateTimeFormatInfo
Imports Microsoft.Office.Core.MsoTriState

Partial Public Class Frm_LedgerVoucher
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the ledgers that had transactions, so the user can pick a ledger. The names go into
    ''' lst, the checked list and the combo box, all in the order of the response.
    ''' </summary>
    Public Sub LoadValidLedger()

        GlobalVariable1.STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Only lst is cleared here, so Chk_SelectLedger, Cbo_LedgerName and MySource keep any
        ' items added by an earlier call.
        lst.Clear()
        Dim xmlstr As String = Nothing
        GlobalVariable1.RequestXML = Nothing

        Try
            ' The inline TDL changes the Trial Balance report to list each ledger separately. It
            ' adds formula ABC as a filter, so only accounts whose debit or credit total is above
            ' zero come back. Opening and closing balances are switched off.
            GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>No</DSPShowOpening><DSPShowClosing>No</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: ExplodeFlag :""Yes""</ADD><ADD>SET: IsLedgerWise :""Yes""</ADD><LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC</LOCAL></REPORT><SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            xmlstr = Nothing

            ' Any exception here, including one from building the request, is shown as a
            ' connection error and ends the load with the Excel flags restored.
            xmlstr = GlobalVariable1.Response_TallyRequest()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

        Try
            GlobalVariable1.HttpReplace()
        Catch ex As Exception
        End Try

        ' In VB, comparing a String to Nothing is also true for "", so an empty response ends the
        ' method silently, just like a null one.
        If xmlstr = Nothing Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        Try
            ' Removes encoded line breaks so that a multi-line name arrives as one line. For
            ' example, "A&#13;&#10;B" becomes "AB".
            xmlstr = xmlstr.Replace("&#13;&#10;", "")
        Catch ex As Exception
        End Try

        Try
            xmlstr = xmlstr.Replace("&#10;", "")
        Catch ex As Exception
        End Try
        Try
            xmlstr = xmlstr.Replace("&#13;", "")
        Catch ex As Exception
        End Try

        Try

            Dim xmlDoc As New XmlDocument
            Try
                ' If the text does not parse, it is passed to GetNewXMLFile and the document is
                ' read from the fixed test_Db.XML path instead. A failure in that second load
                ' reaches the outer catch, which shows the message.
                xmlDoc.Load(New StringReader(xmlstr))
            Catch ep As Exception
                GetNewXMLFile(xmlstr)
                xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

            End Try

            ' The absolute path /ENVELOPE matches only the root element, so the outer loop runs at
            ' most once.
            Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

            For Each node As XmlNode In nodes

                Dim lstxml As XmlNodeList = node.SelectNodes("DSPACCNAME")

                For Each xn2 As XmlNode In lstxml


                    ' LedgerName is a form field, so it keeps the last name read. A DSPACCNAME
                    ' without a DSPDISPNAME child throws here and ends the whole load through the
                    ' outer catch.
                    LedgerName = xn2.SelectSingleNode("DSPDISPNAME").InnerText

                    Chk_SelectLedger.Items.Add(LedgerName)
                    lst.Add(LedgerName)

                Next

            Next

            Try

                For dr As Integer = 0 To lst.Count - 1

                    Cbo_LedgerName.Items.Add(lst(dr))


                Next
                ' AddRange appends to MySource, so the autocomplete source grows with each call
                ' instead of being replaced.
                MySource.AddRange(lst.ToArray())
                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            Catch ex As Exception
            End Try
            ' When no ledgers came back, the combo box is empty and setting index 0 throws. The
            ' outer catch then shows that exception's message.
            Cbo_LedgerName.SelectedIndex = 0

            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Asks Tally for the voucher-type statistics between Dtp_StartDate and Dtp_EndDate. In
    ''' specific mode it lists the returned types in Chk_Ext_VchType.
    ''' </summary>
    Private Sub Ext_AllLedger()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try


            Dim xmlstrCom As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            GlobalVariable1.STartProgressBar()


            Try
                ' Dates are sent as day/month/year without zero padding. For example, day 5 of
                ' month 4 is sent as "5/4/" followed by the year.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE><SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                xmlstrCom = Nothing
                xmlstrCom = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" is removed from the response. A Nothing response throws here, and
                    ' that exception is swallowed, so the empty check below is what ends the
                    ' method.
                    xmlstrCom = xmlstrCom.Replace("?", "")
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            If xmlstrCom = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try

                Dim input = xmlstrCom

                ' Removes encoded CR/LF and &quot; entities before parsing.
                Dim re = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                Dim output As String = re.Replace(input, "")
                xmlstrCom = output
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New XmlDocument
                Try
                    xmlDoc.Load(New StringReader(xmlstrCom))
                Catch ei As Exception
                    ' Same fallback as the ledger load: the text goes to GetNewXMLFile and the
                    ' fixed test_Db.XML file is parsed instead.
                    GetNewXMLFile(xmlstrCom)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try
                Dim nodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim voutype As String = Nothing
                Dim outrec As New ArrayList
                Dim count As String = Nothing
                Dim countlst As New ArrayList

                For Each node As XmlNode In nodes
                    Dim count1 As Integer = 0
                    ' Each AUDITSTATNAME element holds one voucher-type name. outrec collects them
                    ' in document order.
                    Dim lstxml As XmlNodeList = node.SelectNodes("AUDITSTATNAME")


                    For Each xn2 As XmlNode In lstxml
                        Try
                            voutype = xn2.InnerText
                            outrec.Add(voutype)
                        Catch ex As Exception
                        End Try
                    Next

                    If Rb_SpecificVch.Checked = True Then
                        ' The index runs over lstxml but reads outrec. This lines up because the
                        ' single envelope supplies every entry in outrec, in the same order. Items
                        ' are appended to whatever Chk_Ext_VchType already holds.
                        For c As Integer = 0 To lstxml.Count - 1

                            Try

                                Chk_Ext_VchType.Items.Add(outrec(c))
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                Next

                ' In all-vouchers mode the list is not needed. In specific mode, an empty list
                ' means the period has no voucher types, so the user is told and the method ends.
                If Rb_Ext_All.Checked Then

                ElseIf Rb_SpecificVch.Checked = True Then
                    If Chk_Ext_VchType.Items.Count = 0 Then
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If

                End If


                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' EndProgressBar is called twice on this path, once before and once after the message
            ' box.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()

            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Uses an ODBC query instead of XML to list the voucher types that have at least one voucher.
    ''' The names are routed through a throwaway worksheet and the clipboard into Chk_Ext_VchType.
    ''' </summary>
    Private Sub LoadVchType()


        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The list and the select-all box are reset first, so each reload starts from an empty
        ' list.
        Chk_Ext_VchType.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked
        Try

            Dim strsql1 As String = Nothing
            Dim strsql12 As String = Nothing
            Dim strsql2 As String = Nothing

            ' Together with strsql2 this builds "Select $MailingName as [Mailing Name] from
            ' VoucherType where $_TotalVouchers > 0".
            strsql1 = "$MailingName as [Mailing Name]"

            strsql2 = "VoucherType"

            Dim xlQueryTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim xlCons As Object = Nothing
            Dim xlRsts As Object = Nothing
            Dim xlads As Integer
            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer selects the 32-bit DSN
                ' and an 8-byte pointer selects the 64-bit one. For any other size xlCons stays
                ' Nothing, and the recordset open below fails with the same message.
                If IntPtr.Size = 4 Then
                    xlCons = CreateObject("ADODB.Connection")
                    xlCons.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    xlCons = CreateObject("ADODB.Connection")
                    xlCons.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' ADO constants: 3 for CursorLocation is a client-side cursor, xlads = 1 is a keyset
            ' cursor, and the final 3 is optimistic locking.
            xlads = 1
            Try
                xlRsts = CreateObject("ADODB.Recordset")
                xlRsts.CursorLocation = 3
                xlRsts.Open("Select " + strsql1 + " from  " + strsql2 + " where $_TotalVouchers > 0", xlCons, xlads, 3)
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' The new sheet becomes the active sheet, which the query table and cell selections
            ' below depend on. If naming it fails, for example because a sheet called LoadLedger
            ' already exists, the error is ignored.
            Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LoadLedger"
            Catch ex As Exception
            End Try

            ' Refresh writes the recordset to the active sheet starting at A1, with a header row
            ' in row 1. The connection is closed only after that.
            xlQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=xlRsts, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet

            xlQueryTable.Refresh()
            xlCons.Close()
            xlCons = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Removes "$" from the header cells across row 1. A1 is then overwritten with
                ' "Mailing Name" anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                strsql1 = "$MailingName as [Mailing Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Mailing Name"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last filled cell and copies it. The clipboard text
                ' then holds one cell per line.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim strclipboard1 = System.Windows.Forms.Clipboard.GetText()
                Try
                    ' Quotes are stripped, and Trim drops the trailing line break that Excel adds,
                    ' so the split gives no empty last entry.
                    strclipboard1 = strclipboard1.Replace("""", "").Trim()
                Catch ex As Exception

                End Try
                Dim result() As String = strclipboard1.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                ' Distinct keeps the first occurrence of each name in its original order. For
                ' example, "Sales", "Sales", "Payment" becomes "Sales", "Payment".
                Dim distinctString() As String = result.Distinct().ToArray()
                ' Nothing or "" clipboard text adds no items.
                If strclipboard1 = Nothing Then
                Else
                    For Each number As String In distinctString
                        Chk_Ext_VchType.Items.Add(number)
                    Next

                End If


                ' The temporary sheet is deleted while DisplayAlerts is off, so Excel asks no
                ' confirmation.
                tmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' All-vouchers mode hides the voucher-type list and its select-all box. Clearing this option
    ''' shows them again.
    ''' </summary>
    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged
        If Rb_Ext_All.Checked = True Then

            Chk_Ext_VchType.Visible = False
            Chk_Vch_SelectAll.Visible = False

        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Vch_SelectAll.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Each time specific mode is chosen, the list is reloaded from Tally through LoadVchType.
    ''' Leaving this mode hides only the list, not Chk_Vch_SelectAll.
    ''' </summary>
    Private Sub Rb_SpecificVch_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SpecificVch.CheckedChanged
        If Rb_SpecificVch.Checked = True Then
            Chk_Ext_VchType.Visible = True
            Chk_Vch_SelectAll.Visible = True
            LoadVchType()
        ElseIf Rb_SpecificVch.Checked = False Then
            Chk_Ext_VchType.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' Rb_Selected and Rb_Specific drive the same two groups in opposite ways, so exactly one of
    ''' Grp_Selected and Grp_Specific is visible after either handler runs.
    ''' </summary>
    Private Sub Rb_Selected_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Selected.CheckedChanged
        If Rb_Selected.Checked = True Then
            Grp_Selected.Visible = True
            Grp_Specific.Visible = False
        ElseIf Rb_Selected.Checked = False Then
            Grp_Selected.Visible = False
            Grp_Specific.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' This is the mirror of the Rb_Selected handler. Because each handler sets both groups, the
    ''' result does not depend on which radio event fires first.
    ''' </summary>
    Private Sub Rb_Specific_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Specific.CheckedChanged
        If Rb_Specific.Checked = True Then
            Grp_Specific.Visible = True
            Grp_Selected.Visible = False

        ElseIf Rb_Specific.Checked = False Then
            Grp_Specific.Visible = False
            Grp_Selected.Visible = True


        End If

    End Sub

End Class
