' Handles the ledger-selection options of a form that extracts data into Excel. Radio buttons
' switch between three panels: grouped, equal and containing. Each panel has a checked list driven
' by a select-all box. Filling the lists is left to shared helpers such as LoadValidLedgerGroup
' and LoadValidLedger. Changing either extract date unticks the opening/closing balance box unless
' both dates match the period text boxes. LoadGroup reads group names from an ODBC source through
' ADO into a temporary worksheet, copies the name column back through the clipboard, and fills the
' parent combo and its autocomplete source.
Imports System.Data
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb

Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        Try

            ' Any failure to open the help file is swallowed, so the click simply does nothing.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "TransactionsDB.html")

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Runs on both checking and unchecking, so the voucher-type list is cleared and reloaded by
    ''' Ext_AllLedger each time either radio button changes.
    ''' </summary>
    Private Sub Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_Select.CheckedChanged

        Try

            Chk_Ext_VchType.Items.Clear()
            Ext_AllLedger()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged

        ' With "all" chosen the voucher-type list and its select-all box are hidden rather than
        ' cleared, so earlier ticks survive if the user switches back.
        If Rb_Ext_All.Checked = True Then
            Chk_Ext_VchType.Visible = False
            Chk_Ext_SelectAll.Visible = False

        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Ext_SelectAll.Visible = True
        End If

    End Sub

    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.CheckedChanged

        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()

            lst.Clear()
            ' DB_Ledgers_Status is only set here, never reset, so with Rb_All_Ledgers unchecked it
            ' keeps whatever value it last held before the dialog reads it.
            If Rb_All_Ledgers.Checked Then

                DB_Ledgers_Status = "All"

            End If
            ' The dialog is modal, so LoadValidLedgerGroup runs only after the user closes it and
            ' the dialog has been disposed.
            Dim SelectLedgers As New Frm_SelectLedgerBasedOnParent
            SelectLedgers.ShowDialog()
            SelectLedgers.Dispose()
            LoadValidLedgerGroup()
            Grp_Equal.Visible = False
            Grp_Containing.Visible = False

        End If

    End Sub

    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged

        If Rb_Ledger.Checked = True Then

            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            ' The placeholder sits at index 0 of the combo and is added before LoadValidLedger, so
            ' loaded ledgers follow it.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False

        End If

    End Sub

    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged

        Try

            ' If nothing is selected, SelectedItem is Nothing and ToString throws; the empty Catch
            ' turns that into a no-op.
            Dim ComboboxVal As String = Cbo_LedgerName.SelectedItem.ToString
            ' Every list entry whose text equals the combo text is ticked and selected, so
            ' duplicates are all ticked. Ticks from earlier choices are never removed.
            For i As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                If ComboboxVal = Chk_SelectLedger.Items.Item(i).ToString Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged

        Try

            ' LoadGroup setting SelectedIndex to 0 also raises this event, so the ledger list
            ' reloads right after the group combo is filled.
            LoadValidLedgerGroup()

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged

        If Chk_GrpSelectAll.Checked = True Then

            SelectAll(Chk_Grpledger)

        Else

            UnSelectAll(Chk_Grpledger)

        End If

    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged

        If Chk_SelectAll.Checked Then
            SelectAll(Chk_SelectLedger)
        Else
            UnSelectAll(Chk_SelectLedger)
        End If

    End Sub

    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.CheckedChanged

        If Rb_Containing.Checked Then
            Grp_Containing.Visible = True
            ' Clearing the filter text and the list prevents results from an earlier search from
            ' being shown under a new filter.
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

    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click

        Try

            LoadContainsLedger()

        Catch ex As Exception
        End Try

    End Sub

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

    Private Sub Ext_StrDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_StrDate.ValueChanged

        Try

            ' CDate throws if either period text box is not a valid date; the empty Catch then
            ' leaves the checkbox unchanged. VB's And evaluates both comparisons. Example: a start
            ' date equal to the period start but a later end date makes the condition false, so
            ' the box is unticked.
            If Ext_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then
            Else
                Chk_Ext_OBCB.Checked = False
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Ext_EndDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_EndDate.ValueChanged

        Try

            ' Mirrors the start-date handler, so changing either picker applies the same rule.
            If Ext_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then
            Else
                Chk_Ext_OBCB.Checked = False
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Chk_CostCentre1_Click(sender As Object, e As EventArgs) Handles Chk_CostCentre1.Click

        Try

            If Chk_CostCentre1.Checked = True Then
                ' DB_TabPages is set before the dialog opens so the condition form can see which
                ' tab launched it.
                DB_TabPages = "Extract"
                Dim openCondition As New Frm_InOutFlow_Condition
                openCondition.ShowDialog()

            Else
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Chk_Ext_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Ext_SelectAll.CheckedChanged

        Try

            If Chk_Ext_SelectAll.Checked Then
                SelectAll(Chk_Ext_VchType)
            Else
                UnSelectAll(Chk_Ext_VchType)
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub LoadGroup()

        ' Screen updating and alerts stay off for the whole load. Each early exit restores them
        ' itself, because it skips the restore at the end of the method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        ' lst and MySource are cleared along with the combos, so the autocomplete list only ever
        ' holds names from this load.
        lst.Clear()
        MySource.Clear()
        Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")

        If Rb_All_Ledgers.Checked Then

            Dim TmpSheet As Object = Nothing
            Try

                Dim FieldName As String = Nothing
                Dim Condition As String = Nothing
                Dim TableName As String = Nothing
                FieldName = "$Name as [Name]"
                TableName = "Groups"
                Dim qt As QueryTable
                Dim Conn As Object = Nothing
                Dim Rs As Object = Nothing
                Dim CursorType As Integer

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matching the process bitness is chosen.
                    If IntPtr.Size = 4 Then
                        Conn = CreateObject("ADODB.Connection")
                        Conn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        Conn = CreateObject("ADODB.Connection")
                        Conn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                CursorType = 1

                Try
                    Rs = CreateObject("ADODB.Recordset")
                    ' 3 is ADO's client-side cursor location. The Open arguments 1 and 3 are a
                    ' keyset cursor with optimistic locking. A client-side cursor keeps the rows
                    ' in the recordset, so the query table can read it.
                    Rs.CursorLocation = 3
                    Rs.Open("Select " & FieldName & " From  " & TableName, Conn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    Conn.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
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
                ' TmpSheet keeps a reference to the added sheet so it can be deleted later even if
                ' the rename fails.
                TmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' If the rename fails, the sheet keeps its default name; the delete below
                    ' goes through the reference kept when the sheet was added.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception
                End Try

                ' The query table is placed at A1 of the active sheet, which is the sheet just
                ' added, so headers land in row 1 and names from row 2 down.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                ' The rows are already on the sheet after Refresh, so the connection can be closed
                ' here, and also when Refresh fails.
                Try
                    qt.Refresh()
                Finally
                    Conn.Close()
                End Try
                Conn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The header row, from A1 to the last contiguous filled column, has every "$"
                    ' removed. A1 is then overwritten with "Name", so the header no longer carries
                    ' the query's field syntax.
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    FieldName = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The selection runs from A2 down to the last contiguous filled cell, so a
                    ' blank cell in the column cuts the list short at that point.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()

                    Dim ClipText As String = Clipboard.GetText()

                    Try
                        ' Quotes are stripped and Trim drops the trailing newline of the copied
                        ' range. For example, "Capital\r\nAssets\r\n" becomes two names instead of
                        ' two names plus an empty one.
                        ClipText = ClipText.Replace("""", "").Trim()
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                    Try
                        If ClipText = Nothing Then
                        Else
                            ' StringSplitOptions.None keeps empty pieces; the check below skips
                            ' them, because a VB string compares equal to Nothing when empty.
                            Dim GroupNames As String() = ClipText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each GroupName As String In GroupNames
                                ' Names already in the combo are skipped, so duplicate rows from
                                ' the source appear once in both the combo and lst.
                                If Cbo_LoadGroup.Items.Contains(GroupName) Then
                                Else
                                    If GroupName = Nothing Then
                                    Else
                                        Cbo_LoadGroup.Items.Add(GroupName)
                                        lst.Add(GroupName)
                                    End If
                                End If
                            Next

                            Try
                                MySource.AddRange(lst.ToArray())
                                Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                                Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception
                            End Try
                        End If
                        ' Index 0 is the placeholder. Moving off -1 after the clear raises
                        ' SelectedIndexChanged, so the grouped ledger list is refreshed even when
                        ' no names were read.
                        Cbo_LoadGroup.SelectedIndex = 0
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected first, then deleted via the selected sheets.
                    ' Alerts are off, so Excel asks no confirmation.
                    TmpSheet.Select()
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
                ' Only this outer handler deletes the temporary sheet. Failures caught by the
                ' inner handler above return without reaching this line.
                If TmpSheet IsNot Nothing Then TmpSheet.Delete()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        End If

        ' Reached on success and after any caught failure, so Excel's display settings are always
        ' restored once the early-exit paths are ruled out.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
End Class
