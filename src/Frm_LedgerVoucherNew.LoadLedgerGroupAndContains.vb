' Fills the ledger lists of the voucher form from the accounting system in three ways. Picking a
' ledger in the combo box ticks and selects the matching entry in the checked list. Picking a
' group sends an XML export request for a ledger-wise trial balance, filtered to that group's
' ledgers with debits or credits above zero, and parses the reply into the group list. The Load
' button runs an ODBC query for ledger names containing the typed text, writes the result to a
' temporary sheet, reads the names back through the clipboard and deletes that sheet. EmpRow
' deletes the fully blank rows of the active sheet.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Drawing
Imports System.Drawing.Drawing2D
Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Matching is by the item's text, and every entry equal to it is ticked and selected. Earlier
    ''' ticks are not cleared, so picks add up. Errors are swallowed, such as when SelectedItem is
    ''' Nothing and ToString throws.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            Dim ItemToSearch = Cbo_LedgerName.SelectedItem.ToString()
            For i = 0 To Chk_SelectLedger.Items.Count - 1
                If ItemToSearch = Chk_SelectLedger.Items.Item(i).ToString() Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any error from the load, such as having no group selected, is swallowed here.
    ''' </summary>
    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
        Try
            LoadValidLedgerGroup()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds the export request from the chosen group, sends it, and lists each returned ledger's
    ''' display name in Chk_Grpledger. A connection or parse error ends the progress bar and shows a
    ''' message.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Chk_Grpledger.Items.Clear()
        Dim LoadGroup As String = Nothing

        LoadGroup = Cbo_LoadGroup.SelectedItem.ToString
        ' The group name goes inside the XML request, so an ampersand must be escaped to keep the
        ' envelope well formed. For example, "Loans & Advances" becomes "Loans &amp; Advances".
        LoadGroup = LoadGroup.Replace("&", "&amp;")

        Dim Response As String = Nothing

        RequestXML = Nothing

        Try
            ' The request changes the Trial Balance report to ledger-wise and exploded, and
            ' fetches the debit and credit totals. Filter ABC1 keeps items whose $Parent equals
            ' the group, and filter ABC keeps those with credits or debits above zero.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>No</DSPShowOpening><DSPShowClosing>No</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: ExplodeFlag :""Yes""</ADD><ADD>SET: IsLedgerWise :""Yes""</ADD><LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC1</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC</LOCAL></REPORT><SYSTEM TYPE=""Formulae"" NAME=""ABC1"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$Parent = '" & LoadGroup & "'</SYSTEM><SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            Response = Response_TallyRequest()

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try
        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        ' In VB an empty string equals Nothing, so an empty reply also ends the sub here.
        If Response = Nothing Then EndProgressBar() : Exit Sub
        Try
            ' The encoded carriage-return and line-feed entities are removed, the pair first and
            ' then any single leftovers, so that names do not carry line breaks into the list.
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception
        End Try
        Try
            Response = Response.Replace("&#10;", "")
        Catch ex As Exception
        End Try
        Try
            Response = Response.Replace("&#13;", "")
        Catch ex As Exception
        End Try

        Dim doc As XmlDocument
        Dim nodelst As XmlNodeList
        Dim xNodeName As XmlNode
        Try
            doc = New XmlDocument
            Try
                ' When the reply does not parse as it stands, it goes through GetNewXMLFile and is
                ' loaded from test_Db.XML under pfFolderPath. If that load also fails, the outer
                ' Catch shows the error.
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
            End Try

            ' Each DSPACCNAME under the ENVELOPE root is one ledger, and its DSPDISPNAME text
            ' becomes a list entry. An entry without DSPDISPNAME throws, that one item is caught
            ' and skipped, and the rest still load.
            nodelst = doc.DocumentElement.SelectNodes("/ENVELOPE")
            For Each xNodeName In nodelst
                Dim xdata As XmlNodeList
                xdata = xNodeName.SelectNodes("DSPACCNAME")
                For Each data As XmlNode In xdata

                    Try
                        LedgerName = data.SelectSingleNode("DSPDISPNAME").InnerText
                        ' LedgerName is a class field, so after the loop it holds the last name
                        ' added.
                        Chk_Grpledger.Items.Add(LedgerName)
                    Catch ex As Exception
                    End Try

                Next
            Next


            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try

        ' These lines are reached only when the parse block finishes without an exception.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Finds the last used row as the first row of UsedRange plus its row count minus 1. For
    ''' example, a used range of B3:D10 gives 3 + 8 - 1 = 10. It walks up from there and deletes
    ''' each row where CountA is 0. Going bottom-up means a deletion never shifts a row that has not
    ''' yet been checked.
    ''' </summary>
    Private Sub EmpRow()
        Try
            StartPrB()
            Dim UsedRowsCount As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            Dim i As Long
            For i = UsedRowsCount To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Globals.ThisAddIn.Application.DisplayAlerts = True

            EndPrb()

        Catch ex As Exception
            EndPrb()
        End Try
    End Sub
#Region "Load Data for Containing"
    ''' <summary>
    ''' Errors from the load are swallowed.
    ''' </summary>
    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        Try
            LoadContainsLedger()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Queries the ledgers whose name contains the text in Txt_Containing and lists them in
    ''' Chk_Containing. An empty text box only shows a prompt.
    ''' </summary>
    Private Sub LoadContainsLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        If Txt_Containing.Text = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            STartProgressBar()
            Chk_Containing.Items.Clear()
            Try
                Dim StockCommand As String = Nothing
                Dim LedgerCommand As String = Nothing
                Dim From_values As String = Nothing
                StockCommand = "$Name as [Name]"
                From_values = "ListofAllLedgers"
                ContainsLedger = Txt_Containing.Text
                Dim queryTable As Excel.QueryTable
                Dim con As Object = Nothing
                Dim rs As Object = Nothing
                Dim test As Integer
                Try
                    ' The 32-bit and 64-bit ODBC drivers use separate DSNs, chosen by pointer
                    ' size.
                    If IntPtr.Size = 4 Then
                        'It is a 32 bit process
                        con = CreateObject("ADODB.Connection")
                        con.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        'It is a 64 bit process
                        con = CreateObject("ADODB.Connection")
                        con.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                'Open a recordset from DSN 
                test = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3
                    ' The typed text is appended as it is, without quotes. For example, "Bank"
                    ' gives "where $Name Contains Bank". Any failure here, including a query
                    ' error, shows the "Tally is not opened" message.
                    rs.Open("Select " & StockCommand & " from  " & From_values & " where " & "$Name Contains " & ContainsLedger & "", con, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' The added sheet becomes active, and every later step works through ActiveSheet.
                ' A failed rename, such as when a sheet named ContainsLedger already exists,
                ' leaves the default name, and nothing later depends on the name.
                Dim tmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try
                ' The query table reads the open recordset, writing headers and rows from A1. The
                ' connection is closed only after Refresh.
                queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                ' cDs is a shared field reset to an empty DataSet. Nothing in this sub reads it
                ' afterwards.
                cDs = New DataSet
                queryTable.Refresh()
                'Close the connection and cleanup
                con.Close()
                con = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    ' Removes "$" from the header cells from A1 rightward, and then A1 is
                    ' overwritten with "Name".
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                    StockCommand = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    ' Selects from A2 down to the end of the filled block, so the header row is
                    ' not taken as a ledger name.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy
                    ' Copying replaces whatever the user had on the clipboard.
                    Dim clipboardValue As String = Clipboard.GetText()
                    Dim lines As String()

                    Try
                        clipboardValue = clipboardValue.Replace("""", "").Trim()
                    Catch ex As Exception
                    End Try

                    ' Each line becomes one list item. Unlike the voucher-type load, repeated
                    ' names are kept.
                    lines = clipboardValue.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try
                        ' A selection of only blank cells trims to "", which equals Nothing in VB,
                        ' so the not-found message is shown instead of adding one blank item.
                        If clipboardValue = Nothing Then
                            EndProgressBar()
                            MessageBox.Show("LedgerName not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub

                        Else
                            For Each line As String In lines
                                Chk_Containing.Items.Add(line)
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' The temporary sheet is selected by reference and deleted while DisplayAlerts
                    ' is False, so no confirmation appears.
                    tmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                ' This ends the progress bar on the normal path and after the inner Catch, whose
                ' own call already ran.
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If
    End Sub

#End Region

End Class
