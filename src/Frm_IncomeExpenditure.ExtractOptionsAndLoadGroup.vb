' Fills and reacts to the option controls of the income and expenditure form. Three radio buttons
' choose how ledgers are picked: by parent group, by exact name, or by containing text. Each
' choice shows its own group box and hides the other two. Each select-all check box passes its
' paired checked list to SelectAll or UnSelectAll. LoadGroup fills the parent-name combo from an
' ADODB recordset of group names read over ODBC: an Excel QueryTable writes the rows to a
' temporary sheet, the name column is read back through the clipboard, and the sheet is deleted
' afterwards.
Imports Microsoft.Win32
Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so that the Handles clauses below can attach to their
    ''' events.
    ''' </summary>
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents Rb_All_Ledgers As System.Windows.Forms.RadioButton
    Friend WithEvents Txt_StartingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_EndingPeriod1 As System.Windows.Forms.TextBox
    Friend WithEvents Chk_Ext_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_Group As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ledger As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_Ext_OBCB As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Ext_VchType As System.Windows.Forms.CheckedListBox
    Friend WithEvents Rb_Ext_All As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Grouped As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_GrpSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Grpledger As CheckedListBox
    Friend WithEvents Cbo_LoadGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_Containing As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Containing As CheckedListBox
    Friend WithEvents Grp_Equal As System.Windows.Forms.GroupBox
    Friend WithEvents Cbo_LedgerName As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Opens the "TransactionsDB.html" topic of the help file; any error is swallowed, so a missing
    ''' help file fails silently.
    ''' </summary>
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            'help provider help file
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "TransactionsDB.html")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when this option becomes checked and when it becomes unchecked, so
    ''' the voucher-type list is cleared and refilled by Ext_AllLedger on either change.
    ''' </summary>
    Private Sub Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_Select.CheckedChanged
        Try
            Chk_Ext_VchType.Items.Clear()
            Ext_AllLedger()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' While the "all" option is checked, the voucher-type list and its select-all box are hidden;
    ''' otherwise they are shown.
    ''' </summary>
    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged
        If Rb_Ext_All.Checked = True Then
            Chk_Ext_VchType.Visible = False
            Chk_Ext_SelectAll.Visible = False
        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Ext_SelectAll.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' This handler acts only when the option becomes checked. It clears the parent combo, the
    ''' grouped list and lst before anything is loaded.
    ''' </summary>
    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.CheckedChanged
        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            lst.Clear()
            If Rb_All_Ledgers.Checked = True Then
                ' DB_Ledgers_Status must be set before the dialog below opens, so it is decided
                ' here from the all-ledgers option: "All" when that option is checked, otherwise
                ' "Expense".
                DB_Ledgers_Status = "All"
            Else
                DB_Ledgers_Status = "Expense"
            End If

            ' ShowDialog blocks until the selector closes, and a form shown modally is not
            ' disposed on close, hence the explicit Dispose. LoadValidLedgerGroup runs only after
            ' that.
            Dim Frm_AB As New Frm_SelectLedgerBasedOnParent

            Frm_AB.ShowDialog()
            Frm_AB.Dispose()
            LoadValidLedgerGroup()
            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' The combo is emptied and given a placeholder as its first item before LoadValidLedger runs.
    ''' </summary>
    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked = True Then
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Matching is an exact string comparison against each list item. Every item whose text equals
    ''' the chosen name is checked and highlighted, and items checked earlier stay checked. If
    ''' nothing is selected, the ToString call throws and the error is swallowed.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            Dim newvalue As String = Cbo_LedgerName.SelectedItem.ToString
            Dim i As Integer
            For i = 0 To Chk_SelectLedger.Items.Count - 1
                If newvalue = Chk_SelectLedger.Items(i).ToString Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If


            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Setting SelectedIndex in LoadGroup also raises this handler, so the grouped list is reloaded
    ''' after a fill as well as after a user choice.
    ''' </summary>
    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
        Try
            LoadValidLedgerGroup()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Checking the box checks every grouped ledger, and unchecking it clears them all, through
    ''' SelectAll and UnSelectAll.
    ''' </summary>
    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
        Else
            UnSelectAll(Chk_Grpledger)
        End If

    End Sub

    ''' <summary>
    ''' The same select-all pattern is applied to the exact-name ledger list.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        Else
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub
    ''' <summary>
    ''' Switching to containing mode resets the search text and result list, hides the other two
    ''' modes, then calls EmpRow.
    ''' </summary>
    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.CheckedChanged
        If Rb_Containing.Checked = True Then
            Grp_Containing.Visible = True
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()
            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False
            EmpRow()
        End If
    End Sub
    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        Else
            UnSelectAll(Chk_Containing)
        End If
    End Sub

    ''' <summary>
    ''' Errors from LoadContainsLedger are swallowed, so a failed load leaves the list as it was.
    ''' </summary>
    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        Try
            LoadContainsLedger()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only the grouped ledger list is emptied; the parent combo and lst keep their contents.
    ''' </summary>
    Private Sub Btn_Ext_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Ext_Par_Clear.Click
        Try

            Chk_Grpledger.Items.Clear()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Chk_Ext_OBCB_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Ext_OBCB.CheckedChanged
        If Chk_Ext_OBCB.Checked = True Then
        ElseIf Chk_Ext_OBCB.Checked = False Then
        End If
    End Sub
    ''' <summary>
    ''' If either date picker differs from the period held in the two text boxes, Chk_Ext_OBCB is
    ''' unchecked; when both match, it is left alone. A text box that is not a valid date makes
    ''' CDate throw, and the check state is then untouched.
    ''' </summary>
    Private Sub Ext_StrDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_StrDate.ValueChanged

        Try

            If Ext_StrDate.Value = CDate(Me.Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then

            Else
                Chk_Ext_OBCB.Checked = False
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the same rule as the start-date handler, so a change to either picker has the same
    ''' effect.
    ''' </summary>
    Private Sub Ext_EndDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_EndDate.ValueChanged

        Try

            If Ext_StrDate.Value = CDate(Me.Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then

            Else
                Chk_Ext_OBCB.Checked = False
            End If


        Catch ex As Exception

        End Try

    End Sub
    Private Sub Chk_Ext_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Ext_SelectAll.CheckedChanged
        Try
            If Chk_Ext_SelectAll.Checked = True Then
                SelectAll(Chk_Ext_VchType)
            Else
                UnSelectAll(Chk_Ext_VchType)
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Every early exit below stops the progress bar and turns Excel screen updating and alerts
    ''' back on before leaving.
    ''' </summary>
    Private Sub LoadGroup()
        ' Screen updating and alerts are turned back on before the method returns.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")
        ' When the all-ledgers option is unchecked, nothing is queried and the combo keeps only
        ' its placeholder.
        If Rb_All_Ledgers.Checked = True Then
            ' cons is declared outside the inner Try blocks so that the outer Catch can still
            ' close it.
            Dim cons = Nothing
            Try
                Dim strCols As String = Nothing
                Dim cdsn As String = Nothing
                Dim strFrom As String = Nothing

                strCols = "$Name as [Name]"
                strFrom = "Groups"
                Dim results As Microsoft.Office.Interop.Excel.QueryTable
                Dim cmd = Nothing
                Try

                    ' The pointer size tells the process bitness: 4 bytes selects the 32-bit data
                    ' source and 8 bytes the 64-bit one.
                    If IntPtr.Size = 4 Then
                        cons = CreateObject("ADODB.Connection")
                        cons.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cons = CreateObject("ADODB.Connection")
                        cons.Open("DSN=TallyODBC64_9000;")
                    End If


                Catch ex As Exception
                    ' Any failure to open the connection is reported with the same message, after
                    ' the progress bar is stopped and the Excel settings are restored.
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                Try

                    ' CursorLocation 3 is adUseClient, and the open arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic. The query reads the Name column of
                    ' Groups.
                    cmd = CreateObject("ADODB.Recordset")
                    cmd.CursorLocation = 3
                    cmd.Open("Select " & strCols & " From  " & strFrom & "", cons, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' The open connection is closed before the message is shown and the method
                    ' exits.
                    cons.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False

                ' TmpSheet keeps a reference to the added sheet so that it can be deleted at the
                ' end whatever its name turns out to be.
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' If the rename fails, for example because a sheet named "Groups" already
                    ' exists, the error is ignored. The cleanup further down deletes the added
                    ' sheet through its reference.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception

                End Try

                ' Sheets.Add activates the new sheet, so the QueryTable is anchored at A1 of that
                ' sheet. Refresh then writes the header row and one name per row below it.
                results = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.
            index).QueryTables.Add(Connection:=cmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.
            index).Range("A1"))

                cDs = New DataSet

                results.Refresh()

                ' The connection is closed once Refresh has copied the rows onto the sheet.
                cons.Close()
                cons = Nothing


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Selects the header cells from A1 rightward and removes any "$" in them, then
                    ' sets A1 explicitly to "Name".
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                        .Select
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                        SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End With
                    strCols = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    ' Selects from A2 down to the end of the filled block, which covers the group
                    ' names without the header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown))
                        .Select
                    End With

                    ' Copying puts the range on the clipboard as text with one cell per line, and
                    ' GetText reads that text back.
                    Globals.ThisAddIn.Application.Selection.Copy
                    Dim str As String = Windows.Forms.Clipboard.GetText()

                    Try
                        ' Quotes are stripped and the outer whitespace is trimmed, which also
                        ' drops the trailing line break after the last name.
                        str = str.Replace("""", "").Trim()
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try

                        ' In VB, comparing a string with Nothing by = is also true for an empty
                        ' string, so empty clipboard text adds no names.
                        If str = Nothing Then

                        Else
                            ' Repeated names are skipped through Items.Contains, and blank lines
                            ' are skipped through the Nothing test. For example, the lines Sales,
                            ' Sales, an empty line and Purchase add Sales and Purchase once each.
                            ' Each name goes into both the combo and lst, so lst matches the combo
                            ' items after the placeholder.
                            Dim aryTextFile() As String = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each line As String In aryTextFile

                                If Cbo_LoadGroup.Items.Contains(line) = True Then

                                Else
                                    If line = Nothing Then

                                    Else
                                        Cbo_LoadGroup.Items.Add(line)
                                        lst.Add(line)
                                    End If
                                End If


                            Next
                            Try

                                ' The names collected in lst become the combo's autocomplete list,
                                ' and SuggestAppend both suggests and completes typed text.
                                MySource.AddRange(lst.ToArray)
                                Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                                Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource

                            Catch ex As Exception

                            End Try
                        End If
                        ' Selecting the placeholder moves the index from -1 to 0, which raises
                        ' SelectedIndexChanged and so calls LoadValidLedgerGroup.
                        Cbo_LoadGroup.SelectedIndex = 0
                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' The temporary sheet is selected through its reference and deleted; with
                    ' alerts off, Excel shows no confirmation prompt.
                    TmpSheet.Select
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' State 0 is adStateClosed. Because cons is set to Nothing right after its normal
                ' close, a later failure does not close it a second time.
                If cons IsNot Nothing AndAlso cons.State <> 0 Then cons.Close()
            End Try
        End If

        ' This final restore covers the normal path and the path where the all-ledgers option is
        ' unchecked.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
