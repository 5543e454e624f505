' Fills the ledger pick-lists of the ledger voucher form, either as a flat list of ledgers or as
' the ledgers under one chosen group, and keeps the "select all" boxes and the ledger-wise flag in
' step with how many items are checked. Group ledgers come from an XML Trial Balance export
' request built in LoadValidLedgerGroup; LoadLedgerGroup reaches the same list by querying an ODBC
' data source into a scratch worksheet and reading it back through the clipboard. Both loaders
' switch off Excel's ScreenUpdating and DisplayAlerts first and turn them back on along every exit
' path, including error paths, and stop the progress bar. They share form-level state such as
' RequestXML, LedgerName and the checked-list controls.
Imports System.Xml
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_LedgerVoucher
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The two radio buttons act as a pair: checking one shows its panel and hides the other. Its
    ''' list is emptied and reloaded every time it becomes checked.
    ''' </summary>
    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked = True Then
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            ' The placeholder goes in at index 0 before LoadValidLedger adds the real names, so it
            ' always sits at the top of the combo.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            Call LoadValidLedger()
            Grp_Grouped.Visible = False
        ElseIf Rb_Ledger.Checked = False Then
            Grp_Equal.Visible = False
            Grp_Grouped.Visible = True
        End If
    End Sub

    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.CheckedChanged
        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            ' The group combo and the group ledger list are rebuilt on every switch to group mode,
            ' so earlier ticks are lost.
            Call LoadGroup()
            Grp_Equal.Visible = False
        ElseIf Rb_Group.Checked = False Then
            Grp_Grouped.Visible = False
            Grp_Equal.Visible = True
        End If
    End Sub

    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
        Try
            ' Choosing a group reloads that group's ledgers. Any failure that escapes the loader
            ' only stops the progress bar and turns Excel's screen updating and alerts back on, so
            ' Excel is not left frozen.
            Call LoadValidLedgerGroup()
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the selected group's ledgers by querying an ODBC data source into a temporary sheet,
    ''' then copying column A back through the clipboard into Chk_Grpledger.
    ''' </summary>
    Private Sub LoadLedgerGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Grpledger.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked
        Dim cnADO As Object = Nothing
        Dim rsADO As Object = Nothing
        Try
            Dim fields As String
            Dim criteria As String
            Dim ObjetcName As String
            fields = "$Name as [Name],$Parent as [Parent]"
            ' For the group "Sundry Debtors" this gives: $Parent ="Sundry Debtors" And
            ' ($_ThisYearBalance > 0 Or $OpeningBalance > 0), so only ledgers with a positive
            ' balance are listed.
            criteria = "$Parent =""" & Cbo_LoadGroup.SelectedItem.ToString & """ And ($_ThisYearBalance > 0 Or $OpeningBalance > 0)"
            ObjetcName = "ListofAllLedgers"
            Dim qtbl As Microsoft.Office.Interop.Excel.QueryTable
            'Set the connectionstring for odbc depends upon 32 or 64 bit
            Dim rows As Integer = 1
            'Connect Tally ODBC tally.
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN that
                ' matches the process bitness is opened.
                If IntPtr.Size = 4 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnADO = CreateObject("ADODB.Connection")
                    cnADO.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            'Recordset 
            Try
                rsADO = CreateObject("ADODB.Recordset")
                ' The ADO values are adUseClient (3) for the cursor location, and adOpenKeyset (1)
                ' with adLockOptimistic (3) for the open. A client-side cursor lets the recordset
                ' be handed to an Excel QueryTable.
                rsADO.CursorLocation = 3
                rsADO.Open("Select " & fields & " from  " & ObjetcName & " where " & criteria & "", cnADO, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                rsADO = Nothing
                If cnADO IsNot Nothing Then cnADO.Close()
                cnADO = Nothing
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try
            'Add new work sheet 
            Dim ScratchSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            'Naming ActiveSheet Name
            Try
                ' Excel refuses a sheet name that is already in use. In that case the error is
                ' swallowed and the sheet keeps its default name, which is why the code below
                ' finds the sheet through ActiveSheet.index and not by name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try
            ' The query table writes the recordset to the new sheet starting at A1, with the field
            ' names in row 1.
            qtbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsADO, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            qtbl.Refresh()
            rsADO.Close()
            rsADO = Nothing
            cnADO.Close
            cnADO = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Header cells can carry the "$" prefix of the query fields, so it is stripped
                ' from row 1 before the headers are set to Name and Parent.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                fields = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last filled cell, so only ledger names, not the
                ' header, are copied to the clipboard.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim result As String = System.Windows.Forms.Clipboard.GetText()
                Try
                    ' Clipboard text ends with a line break, and Trim removes it.
                    ' "Cash\r\nBank\r\n" becomes "Cash\r\nBank" and splits into 2 items, not 3
                    ' with an empty last one.
                    result = result.Replace("""", "").Trim()
                Catch ex As Exception
                End Try
                Dim splitstr As String() = result.Split(New String() {System.Environment.NewLine}, System.StringSplitOptions.None)
                ' In VB an empty string equals Nothing, so this branch is taken when nothing was
                ' copied. The message is held back while the combo still shows its placeholder.
                If result = Nothing Then
                    If Cbo_LoadGroup.SelectedItem.ToString = "--Please Select Parent Name--" Then
                    Else
                        EndProgressBar()
                        MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    For Each Arrival As String In splitstr
                        Chk_Grpledger.Items.Add(Arrival)
                    Next
                End If
                ScratchSheet.Select()
                ' The scratch sheet is deleted while DisplayAlerts is off, so Excel asks no
                ' confirmation question.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            If rsADO IsNot Nothing Then rsADO.Close()
            If cnADO IsNot Nothing Then cnADO.Close()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Fills Chk_Grpledger from an XML Trial Balance export limited by two TDL filters: the
    ''' ledger's parent must equal the chosen group, and its credits or debits must be above zero.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Grpledger.Items.Clear()
        Dim Group As String = Nothing
        ' If nothing is selected, SelectedItem is Nothing, this throws, and the handler's Catch
        ' restores Excel.
        Group = Cbo_LoadGroup.SelectedItem.ToString
        ' The group name is placed inside XML text, so &, < and > are escaped first; "Loans &
        ' Advances" is sent as "Loans &amp; Advances".
        Group = Group.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        Dim XmlRequest As String = Nothing
        ' RequestXML is a form-level field set here before calling Response_TallyRequest, which
        ' takes no arguments.
        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE>" &
"<HEADER>" &
"<VERSION>1</VERSION>" &
"<TALLYREQUEST>Export</TALLYREQUEST>" &
"<TYPE>Data</TYPE>" &
"<ID>Trial Balance</ID>" &
"</HEADER>" &
"<BODY>" &
"<DESC>" &
"<STATICVARIABLES>" &
"<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
"<DSPShowOpening>No</DSPShowOpening>" &
"<DSPShowClosing>No</DSPShowClosing>" &
"<DSPShowTrans>Yes</DSPShowTrans>" &
"<DSPShowNett>No</DSPShowNett>" &
"<DSPShowPerc>No</DSPShowPerc>" &
"<DSPShowAllAccounts>No</DSPShowAllAccounts>" &
"</STATICVARIABLES>" &
"<TDL>" &
"<TDLMESSAGE>" &
"<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" &
"<ADD>SET: ExplodeFlag :""Yes""</ADD>" &
"<ADD>SET: IsLedgerWise :""Yes""</ADD>" &
"<LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL>" &
"<LOCAL>Collection:Default:Add:Filter:ABC1</LOCAL>" &
"<LOCAL>Collection:Default:Add:Filter:ABC</LOCAL>" &
"</REPORT>" &
"<SYSTEM TYPE=""Formulae"" NAME=""ABC1"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$Parent = '" & Group & "'</SYSTEM>" &
"<SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM>" &
"</TDLMESSAGE>" &
"</TDL>" &
"</DESC>" &
"</BODY>" &
"</ENVELOPE>"
            XmlRequest = Nothing
            XmlRequest = Response_TallyRequest()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        Try
            Call HttpReplace()
        Catch ex As Exception
        End Try
        ' A Nothing or empty response means no data came back. The progress bar stops and Excel is
        ' restored, with no message shown.
        If XmlRequest = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            Dim XmlOutPut As String = Nothing
            XmlOutPut = XmlRequest
            Try
                ' The combined CR+LF entity is removed before the single ones. Otherwise
                ' "&#13;&#10;" would be taken apart piece by piece with the same end result, so
                ' the order only spares work. These entities would otherwise remain as line breaks
                ' inside names.
                XmlOutPut = XmlOutPut.Replace("&#13;&#10;", "")
            Catch ex As Exception
            End Try
            Try
                XmlOutPut = XmlOutPut.Replace("&#10;", "")
            Catch ex As Exception
            End Try
            Try
                XmlOutPut = XmlOutPut.Replace("&#13;", "")
            Catch ex As Exception
            End Try
            Try
                Dim NewXML_1 As XmlDocument = New XmlDocument
                Try
                    ' If the cleaned text will not parse, it is passed to GetNewXMLFile and the
                    ' file at the path below is loaded instead.
                    NewXML_1.Load(New StringReader(XmlOutPut))
                Catch ex As Exception
                    GetNewXMLFile(XmlOutPut)
                    NewXML_1.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' Each DSPACCNAME child of the ENVELOPE root is one account row, and its
                ' DSPDISPNAME holds the display name added to the list.
                Dim originalnode As XmlNodeList = NewXML_1.DocumentElement.SelectNodes("/ENVELOPE")
                For Each OdbcNode_1 As XmlNode In originalnode
                    Dim prodname As XmlNodeList = OdbcNode_1.SelectNodes("DSPACCNAME")
                    For Each xNode_1 As XmlNode In prodname
                        Try
                            ' An account node without DSPDISPNAME makes SelectSingleNode return
                            ' Nothing, and the exception is swallowed so that only that row is
                            ' skipped.
                            LedgerName = xNode_1.SelectSingleNode("DSPDISPNAME").InnerText
                            Chk_Grpledger.Items.Add(LedgerName)
                        Catch ex As Exception
                        End Try
                    Next
                Next
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub

    ''' <summary>
    ''' Picking a name in the ledger combo ticks and highlights every entry in Chk_SelectLedger with
    ''' exactly the same text, duplicates included. The placeholder normally matches nothing. A
    ''' Nothing selection throws and is ignored.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            Dim textname As String = Cbo_LedgerName.SelectedItem.ToString
            Dim maxcount As Integer = Chk_SelectLedger.Items.Count - 1
            For l = 0 To maxcount
                If textname = Chk_SelectLedger.Items(l).ToString Then
                    Chk_SelectLedger.SetItemCheckState(l, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(l, True)
                End If
            Next l
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' Excel's settings are restored after Close, so a form closed in the middle of a load does
        ' not leave screen updating or alerts switched off.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' The ledger-wise flag follows the count of checked items. For example, 3 checked sets it, and
    ''' 1 checked clears it. After select-all, a count of 0 leaves it unchanged; after unselect-all
    ''' it is cleared.
    ''' </summary>
    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
            If Chk_Grpledger.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(Chk_Grpledger)
            If Chk_Grpledger.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_Grpledger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_Grpledger.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the group list, applied to the flat ledger list: more than one checked ledger
    ''' turns on ledger-wise output.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
            If Chk_SelectLedger.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(Chk_SelectLedger)
            If Chk_SelectLedger.CheckedItems.Count > 1 Then
                Chk_Ledgerwise.Checked = True
            ElseIf Chk_SelectLedger.CheckedItems.Count = 1 Then
                Chk_Ledgerwise.Checked = False
            ElseIf Chk_SelectLedger.CheckedItems.Count = 0 Then
                Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticks or clears all voucher types together. The ledger-wise flag is not affected.
    ''' </summary>
    Private Sub Chk_Vch_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Vch_SelectAll.CheckedChanged
        If Chk_Vch_SelectAll.Checked = True Then
            SelectAll(Chk_Ext_VchType)
        Else
            UnSelectAll(Chk_Ext_VchType)
        End If
    End Sub

End Class
