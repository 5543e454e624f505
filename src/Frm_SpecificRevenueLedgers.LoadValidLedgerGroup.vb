' Lets the user pick revenue and expense ledgers either by primary group or by parent. Ticking the
' primary group checkbox fills a fixed list of group names. Choosing the parent option opens a
' modal selection dialog and then loads ledgers from the Tally ODBC source. LoadValidLedgerGroup
' builds a `$Parent` filter from GlobalVariable1.DB_PriGrp_List, which nothing here fills, and
' writes the result rows to a temporary Excel sheet. It reads the names back through the clipboard
' into the form's lists. State is shared with the dialog and other code through GlobalVariable1
' text flags such as DB_PriGrp_Status, DB_PriGrp_Name, DB_Ledgers_Status and Close_LoadingBox.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Mixpanel
Imports Newtonsoft.Json
Partial Public Class Frm_SpecificRevenueLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Frm_SpecificRevenueLedgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The flag is kept as the text "True" or "False", not a Boolean. It starts at "False" on
        ' each load and becomes "True" only while the primary group checkbox is ticked.
        GlobalVariable1.DB_PriGrp_Status = "False"
        GlobalVariable1.QuickTip = "Specific Revenue Ledgers"
    End Sub

    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Enabled = True
                Try
                    ' The list is cleared and rebuilt on every tick, so repeated ticking never
                    ' duplicates entries. Index 0 is always the prompt text.
                    Cb_PrimaryGroupList.Items.Clear()
                    Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
                    Cb_PrimaryGroupList.Items.Add("All")
                    Cb_PrimaryGroupList.Items.Add("Direct Expenses")
                    Cb_PrimaryGroupList.Items.Add("Direct Incomes")
                    Cb_PrimaryGroupList.Items.Add("Indirect Expenses")
                    Cb_PrimaryGroupList.Items.Add("Indirect Incomes")
                    Cb_PrimaryGroupList.Items.Add("Purchase Accounts")
                    Cb_PrimaryGroupList.Items.Add("Sales Accounts")
                Catch ex As Exception
                End Try
                ' Unchecking the radio buttons makes the user choose a mode again after changing
                ' the group filter. Their CheckedChanged handlers act only when Checked is True,
                ' so this triggers no reload.
                Rb_Parent.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                GlobalVariable1.DB_PriGrp_Status = "True"
                Cb_PrimaryGroupList.SelectedIndex = 0
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Enabled = False
                GlobalVariable1.DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_Parent_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Parent.CheckedChanged
        If Rb_Parent.Checked = True Then
            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            lst.Clear()
            GlobalVariable1.DB_Ledgers_Status = "SpecificRevenueLedgers"
            ' The selected primary group reaches the dialog only through the global. It is Nothing
            ' when the checkbox is off or no item is selected.
            If Chk_PrimaryGroup.Checked = True AndAlso Cb_PrimaryGroupList.SelectedItem IsNot Nothing Then
                GlobalVariable1.DB_PriGrp_Name = Cb_PrimaryGroupList.SelectedItem.ToString
            Else
                GlobalVariable1.DB_PriGrp_Name = Nothing
            End If
            Dim _Frm_SelectLedgerBasedOnParent As New Frm_SelectLedgerBasedOnParent()
            ' ShowDialog blocks until the dialog closes, so the globals it sets are final before
            ' Close_LoadingBox is read below.
            _Frm_SelectLedgerBasedOnParent.ShowDialog()
            _Frm_SelectLedgerBasedOnParent.Dispose()

            ' Only the exact text "Close" skips the ledger load. Any other value, including
            ' Nothing, loads ledgers.
            If GlobalVariable1.Close_LoadingBox = "Close" Then
            Else
                LoadValidLedgerGroup()
            End If
            Grp_Equal.Visible = False
            Grp_Containing.Visible = False

            GlobalVariable1.EndProgressBar()
        End If
    End Sub

    Private Sub LoadValidLedgerGroup()
        GlobalVariable1.STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Dim filterCon As String = Nothing
        ' Joins each parent into an OR chain. For example, {"Direct Incomes", "Sales Accounts"}
        ' gives "$Parent = 'Direct Incomes' Or $Parent = 'Sales Accounts' Or ". A name with an
        ' apostrophe has it doubled inside the quotes.
        For i As Integer = 0 To GlobalVariable1.DB_PriGrp_List.Count - 1
            Dim filterPriGrp As String = Nothing
            filterPriGrp = (GlobalVariable1.DB_PriGrp_List.Item(i).ToString)

            filterCon = filterCon & "$Parent = '" & filterPriGrp.Replace("'", "''") & "' Or "

        Next
        Dim conn As Object = Nothing
        Dim rs As Object = Nothing
        Try
            Dim test_1, Tblname As String
            test_1 = "$Name as [Name]"
            Tblname = "ListofAllLedgers"
            ' These four trims strip the trailing " Or ". "...'Sales Accounts' Or " loses the
            ' space, then "r", then "O", then the space, leaving "...'Sales Accounts'". The
            ' closing quote stops the trims from eating into the last name. With an empty
            ' DB_PriGrp_List, filterCon stays Nothing and TrimEnd throws. The outer Catch then
            ' ends the progress bar without any message.
            filterCon = filterCon.TrimEnd(" "c)
            filterCon = filterCon.TrimEnd("r"c)
            filterCon = filterCon.TrimEnd("O"c)
            filterCon = filterCon.TrimEnd(" "c)
            Dim conExcel As Excel.QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. This picks the DSN
                ' that matches the bitness of the host Excel process.
                If IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch exx As Exception
                ' Exit Sub still runs the Finally block, which restores ScreenUpdating and
                ' DisplayAlerts.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                rs = CreateObject("ADODB.Recordset")
                ' A client-side cursor is used because the recordset is handed to an Excel
                ' QueryTable below.
                rs.CursorLocation = 3  ''''' adUseClient
                ' In ADO, cursor type 1 is adOpenKeyset and lock type 3 is adLockOptimistic.
                rs.Open("Select " & test_1 & " From  " & Tblname & " Where " & filterCon, conn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex1 As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Sheets.Add makes the new sheet active. Every later ActiveSheet and Selection
            ' reference depends on that.
            Dim tempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()    ' add a new worksheet
            Try
                ' Renaming fails if a sheet named "Groups" already exists. The error is ignored
                ' and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"   ' name the worksheet
            Catch

            End Try
            ' Places the recordset at A1 of the active sheet. Rows are written only by the Refresh
            ' call, which must run before the connection is closed.
            conExcel = Globals.ThisAddIn.Application.Worksheets.Item((Globals.ThisAddIn.Application.ActiveSheet.index)).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item((Globals.ThisAddIn.Application.ActiveSheet.index)).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            conExcel.Refresh()
            conn.Close()
            conn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Dim selectedArea = Globals.ThisAddIn.Application.Selection
                ' Removes the "$" that the field names carry into the header row.
                selectedArea.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                test_1 = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last contiguous non-empty cell. The copy then puts
                ' one name per line on the clipboard.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim data = Clipboard.GetText
                Try
                    ' Strips quotes and trims the trailing line break that the copied text ends
                    ' with. Without the trim, the split would yield an empty final entry.
                    data = data.Replace("""", "").Trim
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    If data = vbNullString Then
                    Else
                        ' Splits on Environment.NewLine, which matches the CRLF line breaks
                        ' between copied rows.
                        Dim line As String() = data.Split(New String() {Environment.NewLine}, StringSplitOptions.None)  ' store the lines in an array

                        ' Each name is added at most once to the checked list, the combo box and
                        ' lst, so duplicate ledger names appear only once.
                        For Each values As String In line
                            If Chk_Grpledger.Items.Contains(values) Then  ' if the item is not there then add it
                            Else
                                Chk_Grpledger.Items.Add(values)
                            End If
                            If Cbo_LoadGroup.Items.Contains(values) Then  ' if the item is not there then add it to combobox
                            Else
                                Cbo_LoadGroup.Items.Add(values)
                            End If

                            If lst.Contains(values) Then
                            Else
                                lst.Add(values)
                            End If
                        Next
                        Try
                            ' MySource was cleared at the start of this method, so the
                            ' autocomplete list holds only the names from this load.
                            MySource.AddRange(lst.ToArray)
                            Cbo_LoadGroup.AutoCompleteCustomSource() = MySource
                            Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
                        Catch ex As Exception
                        End Try

                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' DisplayAlerts is False, so Excel deletes the temporary sheet without asking for
                ' confirmation.
                tempSheet.Delete()
                tempSheet = Nothing
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' On any failure after the sheet was added, the temporary sheet is still removed
                ' and Excel's display settings are restored before the error text is shown.
                If tempSheet IsNot Nothing Then
                    Try
                        tempSheet.Delete()
                    Catch
                    End Try
                End If
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        Finally
            Try
                ' State 0 is adStateClosed in ADO, so only objects that are still open are closed.
                ' On the normal path conn is already Nothing at this point.
                If rs IsNot Nothing AndAlso rs.State <> 0 Then rs.Close()
            Catch
            End Try
            Try
                If conn IsNot Nothing AndAlso conn.State <> 0 Then conn.Close()
            Catch
            End Try
            rs = Nothing
            conn = Nothing
            ' Runs on every exit path, including the early Exit Sub, so Excel never stays with
            ' screen updating or alerts off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        GlobalVariable1.EndProgressBar()
    End Sub

    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked = True Then
            ' Index 0 of the ledger combo box is a prompt. LoadExp_Ledger runs only after the
            ' lists are cleared and that prompt is added.
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadExp_Ledger()

            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub
End Class
