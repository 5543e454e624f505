' Lists Tally voucher types that have at least one voucher, and rebuilds the filter-row combos on
' the day book filter form whenever a field is picked. LoadVoucherType8 opens an ADO connection to
' a Tally ODBC DSN, fills a temporary worksheet through an Excel QueryTable, renames its headers,
' copies the name column through the clipboard and splits it into lines, then deletes the sheet.
' The three SelectedIndexChanged handlers share one pattern for rows 1 to 3: reset the operator
' and value combos, add operators that suit the chosen field, and for some fields call a loader
' that fills the value list. Every method turns off Excel screen updating and alerts before its
' work and turns them back on at the end.
Imports Microsoft.Office.Interop
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Data.SqlClient
Imports System.Data.OleDb
Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

#Region "Voucher Type 8"

    ''' <summary>
    ''' Works entirely through Excel's active workbook, because the recordset can only reach the
    ''' add-in as a QueryTable on a worksheet; the sheet it creates lasts only for the length of
    ''' this call.
    ''' </summary>
    Private Sub LoadVoucherType8()

        ' Alerts stay off so that deleting the temporary sheet later does not ask the user to
        ' confirm, and screen updating stays off so the added and deleted sheet does not flicker
        ' into view.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim Fields As String = Nothing
            Dim Filters As String = Nothing
            Dim Tables As String = Nothing

            ' Tally ODBC columns carry a $ prefix and are aliased to readable names; the filter
            ' keeps only voucher types whose _TotalVouchers count is above zero.
            Fields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
            Filters = "$_TotalVouchers > 0"
            Tables = "VoucherType"

            ' Each exit path below, including the early returns on connection failure, calls
            ' EndProgressBar so the bar does not stay on screen.
            STartProgressBar()

            Dim xlQuery As Excel.QueryTable
            Dim Conn
            Dim Rs
            Dim SerialNo As Integer

            Conn = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN picked
                ' matches the bitness of the Excel host, since ODBC drivers must match the
                ' process.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                ' Any failure to open the DSN is reported as Tally not running, because the Tally
                ' ODBC server only answers while Tally is open with a company loaded.
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try

            ' Open recordset
            SerialNo = 1

            Try
                Rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor, so the full result is fetched into the
                ' recordset before Excel reads it.
                Rs.CursorLocation = 3
                ' With the values above the text sent is "Select $Name as [Name],$_TotalVouchers
                ' as [Total Vouchers] from  VoucherType where $_TotalVouchers > 0 "; 1 and 3 are
                ' adOpenKeyset and adLockOptimistic.
                Rs.Open("Select " & Fields & " from  " & Tables & " where " & Filters & " ", Conn, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' create new worksheet in the workbook
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Renaming fails if the workbook already has a sheet called VoucherType; the error is
            ' ignored and the new sheet keeps its default name, which does not matter since the
            ' sheet is found through ActiveSheet.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "VoucherType"
            Catch ex As Exception

            End Try

            ' Create QueryTable
            xlQuery = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' Refresh QueryTable
            GlobalVariable1.cDs = New DataSet
            ' Refresh writes the column headers into row 1 and the data rows from row 2 down,
            ' starting at A1 of the new sheet; cDs is reset to an empty DataSet just before this.
            xlQuery.Refresh()

            ' The connection can be closed here because the QueryTable has already copied every
            ' row into the sheet.
            Conn.Close()
            Conn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects the header row from A1 across to the last filled cell on its right, so
                ' the Replace below only touches header text and removes any $ that Tally left in
                ' it.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                    :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)


                Fields = "$Name as [Name],$_TotalVouchers as [Total Vouchers]"
                ' The headers are then overwritten outright with the two alias names, so row 1
                ' reads Name and Total Vouchers even if the driver returned other header text.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Total Vouchers"

                ' Starting from A2 skips the header so only voucher type names are collected.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                ' End(xlDown) stops at the last filled cell before a gap; with five voucher types
                ' this selects A2:A6, but if A3 is empty it runs on to the next filled cell or to
                ' the bottom of the sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Global.Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()

                ' The copy puts the selected cells on the clipboard as text, one cell per line,
                ' which GetText then reads back.
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim clipboardValue As String = Windows.Forms.Clipboard.GetText()

                ' Excel wraps a cell in double quotes when its text holds a line break or a quote;
                ' those quotes are removed and Trim drops the trailing newline left after the last
                ' cell.
                Try
                    clipboardValue = clipboardValue.Replace("""", "").Trim()
                Catch ex As Exception

                End Try

                ' For clipboard text "Sales\r\nPurchase" this gives {"Sales", "Purchase"};
                ' StringSplitOptions.None keeps empty entries, so blank cells in the range become
                ' empty strings.
                Dim finalString As String() = clipboardValue.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                For Each str As String In finalString

                Next

                ' The temporary sheet is reselected first because the range selections above may
                ' have left another sheet active, and only the selected sheets are deleted.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' If any worksheet step fails, the progress bar is closed and Excel settings are
                ' restored here, but the temporary sheet is left in the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()

        End Try


        ' Runs after normal completion and after either Catch, so Excel is returned to normal
        ' updating and alerts.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

#End Region

#Region "Field1 SelectedIndexChanged"
    ''' <summary>
    ''' Row 1 of the filter: text fields get eight match operators, Amount gets four comparison
    ''' operators, and the value combo is cleared on every change so no old value stays paired with
    ''' a new field.
    ''' </summary>
    Private Sub CboField1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboField1.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Each branch clears CboFilter1 before adding, so picking the same field twice does not
        ' duplicate operators.
        If CboField1.SelectedItem.ToString = "LedgerName" Then
            CboFilter1.Items.Clear()
            CboFilter1.Text = ""

            CboFilter1.Items.Add("Equals")
            CboFilter1.Items.Add("Containing")
            CboFilter1.Items.Add("Starting With")
            CboFilter1.Items.Add("Ending With")
            CboFilter1.Items.Add("Not Equals")
            CboFilter1.Items.Add("Not Containing")
            CboFilter1.Items.Add("Not Starting With")
            CboFilter1.Items.Add("Not Ending With")

            CboValue1.Items.Clear()
            CboValue1.Text = ""
            ' When the group option button is checked, the LedgerName field is matched against
            ' group names instead, so the value list is filled with groups.
            If Rb_CondGroup.Checked = True Then
                LoadGroupName1()
            Else
                LoadLedgerName1()
            End If

        ElseIf CboField1.SelectedItem.ToString = "VoucherTypeName" Then

            CboFilter1.Items.Clear()
            CboFilter1.Text = ""

            CboFilter1.Items.Add("Equals")
            CboFilter1.Items.Add("Containing")
            CboFilter1.Items.Add("Starting With")
            CboFilter1.Items.Add("Ending With")
            CboFilter1.Items.Add("Not Equals")
            CboFilter1.Items.Add("Not Containing")
            CboFilter1.Items.Add("Not Starting With")
            CboFilter1.Items.Add("Not Ending With")

            CboValue1.Items.Clear()
            CboValue1.Text = ""
            ' Voucher type names for row 1 come from LoadVoucherType; rows 2 and 3 use their own
            ' loaders so each value combo is filled separately.
            LoadVoucherType()

        ElseIf CboField1.SelectedItem.ToString = "Amount" Then

            CboFilter1.Items.Clear()
            CboFilter1.Text = ""

            ' Amount is numeric, so only equality and greater/lesser comparisons are offered and
            ' no value list is loaded.
            CboFilter1.Items.Add("Equals")
            CboFilter1.Items.Add("Not Equals")
            CboFilter1.Items.Add("Greater Than")
            CboFilter1.Items.Add("Lesser Than")

            CboValue1.Items.Clear()
            CboValue1.Text = ""

        ElseIf CboField1.SelectedItem.ToString = "Narration" Then

            ' Narration gets the text operators but no loader, so CboValue1 is left with no items.
            CboFilter1.Items.Clear()
            CboFilter1.Text = ""

            CboFilter1.Items.Add("Equals")
            CboFilter1.Items.Add("Containing")
            CboFilter1.Items.Add("Starting With")
            CboFilter1.Items.Add("Ending With")
            CboFilter1.Items.Add("Not Equals")
            CboFilter1.Items.Add("Not Containing")
            CboFilter1.Items.Add("Not Starting With")
            CboFilter1.Items.Add("Not Ending With")

            CboValue1.Items.Clear()
            CboValue1.Text = ""

        ElseIf CboField1.SelectedItem.ToString = "PartyName" Then

            ' PartyName is handled like Narration: text operators, empty value list.
            CboFilter1.Items.Clear()
            CboFilter1.Text = ""

            CboFilter1.Items.Add("Equals")
            CboFilter1.Items.Add("Containing")
            CboFilter1.Items.Add("Starting With")
            CboFilter1.Items.Add("Ending With")
            CboFilter1.Items.Add("Not Equals")
            CboFilter1.Items.Add("Not Containing")
            CboFilter1.Items.Add("Not Starting With")
            CboFilter1.Items.Add("Not Ending With")

            CboValue1.Items.Clear()
            CboValue1.Text = ""

        End If
        ' Excel settings are restored after the branches, so they return to normal whichever field
        ' was picked, including one that matches no branch.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
#End Region

#Region "Field2 SelectedIndexChanged"
    ''' <summary>
    ''' Row 2 follows the same pattern as row 1 and adds a GroupName field that row 1 does not have.
    ''' </summary>
    Private Sub CboField2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboField2.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        If CboField2.SelectedItem.ToString = "LedgerName" Then
            CboFilter2.Items.Clear()
            CboFilter2.Text = ""

            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Containing")
            CboFilter2.Items.Add("Starting With")
            CboFilter2.Items.Add("Ending With")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Not Containing")
            CboFilter2.Items.Add("Not Starting With")
            CboFilter2.Items.Add("Not Ending With")

            CboValue2.Items.Clear()
            CboValue2.Text = ""

            ' As in row 1, the group option button decides whether the LedgerName field lists
            ' groups or ledgers.
            If Rb_CondGroup.Checked = True Then
                LoadGroupName2()
            Else
                LoadLedgerName2()
            End If
        ElseIf CboField2.SelectedItem.ToString = "GroupName" Then
            CboFilter2.Items.Clear()
            CboFilter2.Text = ""

            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Containing")
            CboFilter2.Items.Add("Starting With")
            CboFilter2.Items.Add("Ending With")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Not Containing")
            CboFilter2.Items.Add("Not Starting With")
            CboFilter2.Items.Add("Not Ending With")

            CboValue2.Items.Clear()
            CboValue2.Text = ""

            ' GroupName always loads group names, whatever the option button says.
            LoadGroupName2()
        ElseIf CboField2.SelectedItem.ToString = "VoucherTypeName" Then

            CboFilter2.Items.Clear()
            CboFilter2.Text = ""

            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Containing")
            CboFilter2.Items.Add("Starting With")
            CboFilter2.Items.Add("Ending With")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Not Containing")
            CboFilter2.Items.Add("Not Starting With")
            CboFilter2.Items.Add("Not Ending With")

            CboValue2.Items.Clear()
            CboValue2.Text = ""

            ' Row 2 uses LoadVoucherType1: the loader suffix runs one below the row number, with
            ' row 1 using the unsuffixed loader.
            LoadVoucherType1()

        ElseIf CboField2.SelectedItem.ToString = "Amount" Then

            CboFilter2.Items.Clear()
            CboFilter2.Text = ""

            ' Same four numeric operators as row 1, with the value combo left empty.
            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Greater Than")
            CboFilter2.Items.Add("Lesser Than")

            CboValue2.Items.Clear()
            CboValue2.Text = ""

        ElseIf CboField2.SelectedItem.ToString = "Narration" Then

            ' Narration and PartyName in row 2 get text operators and an empty value list, as in
            ' row 1.
            CboFilter2.Items.Clear()
            CboFilter2.Text = ""

            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Containing")
            CboFilter2.Items.Add("Starting With")
            CboFilter2.Items.Add("Ending With")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Not Containing")
            CboFilter2.Items.Add("Not Starting With")
            CboFilter2.Items.Add("Not Ending With")

            CboValue2.Items.Clear()
            CboValue2.Text = ""

        ElseIf CboField2.SelectedItem.ToString = "PartyName" Then

            CboFilter2.Items.Clear()
            CboFilter2.Text = ""

            CboFilter2.Items.Add("Equals")
            CboFilter2.Items.Add("Containing")
            CboFilter2.Items.Add("Starting With")
            CboFilter2.Items.Add("Ending With")
            CboFilter2.Items.Add("Not Equals")
            CboFilter2.Items.Add("Not Containing")
            CboFilter2.Items.Add("Not Starting With")
            CboFilter2.Items.Add("Not Ending With")

            CboValue2.Items.Clear()
            CboValue2.Text = ""

        End If
        ' Settings are restored in the same place as in row 1, after all branches.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
#End Region

#Region "Field3 SelectedIndexChanged"
    ''' <summary>
    ''' Row 3 repeats row 2 field for field, working on CboFilter3 and CboValue3 and calling the
    ''' loaders with suffix 3.
    ''' </summary>
    Private Sub CboField3_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboField3.SelectedIndexChanged
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If CboField3.SelectedItem.ToString = "LedgerName" Then
            CboFilter3.Items.Clear()
            CboFilter3.Text = ""

            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Containing")
            CboFilter3.Items.Add("Starting With")
            CboFilter3.Items.Add("Ending With")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Not Containing")
            CboFilter3.Items.Add("Not Starting With")
            CboFilter3.Items.Add("Not Ending With")

            CboValue3.Items.Clear()
            CboValue3.Text = ""

            ' The group option button again switches the LedgerName value list between groups and
            ' ledgers.
            If Rb_CondGroup.Checked = True Then
                LoadGroupName3()
            Else
                LoadLedgerName3()
            End If
        ElseIf CboField3.SelectedItem.ToString = "GroupName" Then
            CboFilter3.Items.Clear()
            CboFilter3.Text = ""

            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Containing")
            CboFilter3.Items.Add("Starting With")
            CboFilter3.Items.Add("Ending With")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Not Containing")
            CboFilter3.Items.Add("Not Starting With")
            CboFilter3.Items.Add("Not Ending With")

            CboValue3.Items.Clear()
            CboValue3.Text = ""

            ' GroupName loads group names for row 3 whatever the option button state.
            LoadGroupName3()
        ElseIf CboField3.SelectedItem.ToString = "VoucherTypeName" Then

            CboFilter3.Items.Clear()
            CboFilter3.Text = ""

            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Containing")
            CboFilter3.Items.Add("Starting With")
            CboFilter3.Items.Add("Ending With")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Not Containing")
            CboFilter3.Items.Add("Not Starting With")
            CboFilter3.Items.Add("Not Ending With")

            CboValue3.Items.Clear()
            CboValue3.Text = ""

            ' LoadVoucherType2 fills the row 3 value list, keeping the one-below suffix used for
            ' row 2.
            LoadVoucherType2()

        ElseIf CboField3.SelectedItem.ToString = "Amount" Then

            CboFilter3.Items.Clear()
            CboFilter3.Text = ""

            ' Amount in row 3 has the same numeric operators and no value list.
            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Greater Than")
            CboFilter3.Items.Add("Lesser Than")

            CboValue3.Items.Clear()
            CboValue3.Text = ""

        ElseIf CboField3.SelectedItem.ToString = "Narration" Then

            CboFilter3.Items.Clear()
            CboFilter3.Text = ""

            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Containing")
            CboFilter3.Items.Add("Starting With")
            CboFilter3.Items.Add("Ending With")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Not Containing")
            CboFilter3.Items.Add("Not Starting With")
            CboFilter3.Items.Add("Not Ending With")

            CboValue3.Items.Clear()
            CboValue3.Text = ""

        ElseIf CboField3.SelectedItem.ToString = "PartyName" Then

            CboFilter3.Items.Clear()
            CboFilter3.Text = ""

            CboFilter3.Items.Add("Equals")
            CboFilter3.Items.Add("Containing")
            CboFilter3.Items.Add("Starting With")
            CboFilter3.Items.Add("Ending With")
            CboFilter3.Items.Add("Not Equals")
            CboFilter3.Items.Add("Not Containing")
            CboFilter3.Items.Add("Not Starting With")
            CboFilter3.Items.Add("Not Ending With")

            CboValue3.Items.Clear()
            CboValue3.Text = ""
        End If
        ' Restores alerts and screen updating for row 3 whichever branch ran.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
#End Region

End Class
