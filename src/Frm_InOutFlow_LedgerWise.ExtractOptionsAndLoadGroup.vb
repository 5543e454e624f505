' Lets the user choose which ledgers and voucher types feed a ledger-wise inflow/outflow extract,
' and fills the parent-group list from the accounting data source. Radio buttons switch between
' three mutually hidden panels: grouped ledgers (Grp_Grouped), an exact ledger name (Grp_Equal)
' and name-contains matching (Grp_Containing). Each of the three select-all checkboxes drives
' SelectAll or UnSelectAll on its checked list. LoadGroup queries group names over ODBC and routes
' them through a temporary worksheet and the clipboard before they reach Cbo_LoadGroup, lst and
' MySource. While it runs, Excel screen updating and alerts are switched off, and every exit path
' switches them back on.
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Web
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Linq

Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Controls are declared WithEvents so the Handles clauses below can bind to them;
    ''' Rb_All_Ledgers also gates whether LoadGroup queries anything at all.
    ''' </summary>
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectLedger As System.Windows.Forms.CheckedListBox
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
    Friend WithEvents Chk_Grpledger As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_LoadGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Grp_Containing As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_Containing As System.Windows.Forms.CheckedListBox
    Friend WithEvents Grp_Equal As System.Windows.Forms.GroupBox
    Friend WithEvents Cbo_LedgerName As System.Windows.Forms.ComboBox

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' Any failure to open the help topic, such as a missing help file, is swallowed, so
            ' the button then does nothing.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "TransactionsDB.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_Select.CheckedChanged
        Try
            ' The voucher-type list is emptied first so Ext_AllLedger repopulates it rather than
            ' appending duplicates.
            Chk_Ext_VchType.Items.Clear()
            Ext_AllLedger()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged
        ' Only visibility changes here; items already ticked in Chk_Ext_VchType stay ticked while
        ' hidden.
        If Rb_Ext_All.Checked = True Then
            Chk_Ext_VchType.Visible = False
            Chk_Ext_SelectAll.Visible = False
        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Ext_SelectAll.Visible = True
        End If
    End Sub

    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.CheckedChanged
        ' Only the button that became checked does work, because unchecking also raises
        ' CheckedChanged.
        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            lst.Clear()
            If Rb_All_Ledgers.Checked = True Then
                ' DB_Ledgers_Status is set before the parent-selection dialog opens and before the
                ' group ledgers are reloaded.
                DB_Ledgers_Status = "All"
            End If
            Dim Frm_SelectLedgerBasedOnParent As New Frm_SelectLedgerBasedOnParent
            ' ShowDialog blocks until the dialog closes, so LoadValidLedgerGroup runs only after
            ' the user's choice there.
            Frm_SelectLedgerBasedOnParent.ShowDialog()
            Frm_SelectLedgerBasedOnParent.Dispose()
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
            ' The prompt is added before LoadValidLedger fills the combo, so it sits at index 0
            ' ahead of the ledger names.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger()


            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            Dim Selectedlist As String
            ' If nothing is selected, SelectedItem is Nothing, ToString throws, and the Catch
            ' leaves the list unchanged.
            Selectedlist = Cbo_LedgerName.SelectedItem.ToString
            ' Every item whose text equals the combo text is ticked and highlighted; earlier ticks
            ' are never cleared, so picking several names in turn accumulates them.
            For i = 0 To Chk_SelectLedger.Items.Count - 1
                If Selectedlist = Chk_SelectLedger.Items(i).ToString Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
        Try
            ' Re-reading the ledger group runs on each selection change, including the reset to
            ' the placeholder at index 0 that LoadGroup performs.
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
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        Else
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub

    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.CheckedChanged
        If Rb_Containing.Checked = True Then
            Grp_Containing.Visible = True
            ' The search text and the match list are reset each time this mode is chosen, so
            ' Btn_LoadLedger starts from an empty filter.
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

    ''' <summary>
    ''' Both branches are empty, so toggling this box only stores its state for other code to read.
    ''' </summary>
    Private Sub Chk_Ext_OBCB_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Ext_OBCB.CheckedChanged
        If Chk_Ext_OBCB.Checked = True Then

        ElseIf Chk_Ext_OBCB.Checked = False Then

        End If
    End Sub

    Private Sub Ext_StrDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_StrDate.ValueChanged
        Try
            ' If both pickers match the period text, the box is left as is; if either differs, it
            ' is unticked. And evaluates both CDate calls, so unparsable period text throws and
            ' the Catch leaves the box unchanged.
            If Ext_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then

            Else
                Chk_Ext_OBCB.Checked = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Ext_EndDate_ValueChanged(sender As Object, e As EventArgs) Handles Ext_EndDate.ValueChanged
        Try
            ' Same rule as the start-date handler, so whichever picker moves away from the period
            ' clears the opening/closing balance option.
            If Ext_StrDate.Value = CDate(Txt_StartingPeriod1.Text) And Ext_EndDate.Value = CDate(Txt_EndingPeriod1.Text) Then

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
    ''' Fills Cbo_LoadGroup with distinct group names from the data source; when Rb_All_Ledgers is
    ''' unchecked, it only clears the lists and adds the placeholder.
    ''' </summary>
    Private Sub LoadGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        ' The placeholder goes in first, so it is index 0, the selection restored at the end, and
        ' also a value the duplicate check would skip.
        Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")
        If Rb_All_Ledgers.Checked = True Then
            Dim MyconSr As Object = Nothing
            Try
                Dim FetchingFields As String = Nothing
                Dim Condition As String = Nothing
                Dim TallyObjectName As String = Nothing
                FetchingFields = "$Name as [Name]"
                TallyObjectName = "Groups"
                Dim TD As QueryTable
                Dim Rs As Object
                Dim TypeName As Integer = 1
                Try
                    ' Pointer size picks the data source name: a 4-byte pointer means a 32-bit
                    ' process and an 8-byte pointer a 64-bit one, each needing its matching ODBC
                    ' driver.
                    If IntPtr.Size = 4 Then
                        MyconSr = CreateObject("ADODB.Connection")
                        MyconSr.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        MyconSr = CreateObject("ADODB.Connection")
                        MyconSr.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' When the connection cannot be opened, the progress bar is closed and Excel's
                    ' screen updating and alerts are restored before leaving, because the final
                    ' restore at the end of the method is skipped by Exit Sub.
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                Try
                    Rs = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is a client-side cursor, which keeps the recordset usable
                    ' by the QueryTable after the query runs.
                    Rs.CursorLocation = 3
                    Rs.Open("Select " & FetchingFields & " From  " & TallyObjectName & "", MyconSr, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch previous As Exception
                    ' A failed query closes the open connection before the same message and
                    ' restore-and-exit path.
                    MyconSr.Close()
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
                ' A new sheet becomes the active sheet, and the QueryTable below targets whatever
                ' sheet is active, so this order matters.
                Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' The rename is best-effort; if it fails, for example because a sheet named
                    ' Groups already exists, the data still lands on the new sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception
                End Try
                TD = CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), QueryTable)
                cDs = New DataSet
                ' Refresh copies the recordset onto the sheet from A1, which is why the connection
                ' can be closed right after.
                TD.Refresh()
                MyconSr.Close()
                MyconSr = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' The header row may carry the field prefix, so "$" is stripped across row 1
                    ' and then A1 is overwritten with a plain "Name".
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    FetchingFields = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Selects A2 down to the last contiguous filled cell, the group names without
                    ' the header, and copies them so they can be read as clipboard text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim Clipdata As String = Clipboard.GetText
                    Try
                        ' Quotes are stripped and Trim drops the trailing newline left by the
                        ' copy. Example: clipboard A, B, A on three lines gives A and B in the
                        ' combo, because the second A is already contained.
                        Clipdata = Clipdata.Replace("""", "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try
                        If Clipdata = Nothing Then
                        Else
                            ' Splitting on Environment.NewLine yields one name per line; lines
                            ' with no text are skipped below.
                            Dim Clplines As String() = Clipdata.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each Clpline As String In Clplines
                                If Cbo_LoadGroup.Items.Contains(Clpline) Then
                                Else
                                    If Clpline = Nothing Then
                                    Else
                                        Cbo_LoadGroup.Items.Add(Clpline)
                                        lst.Add(Clpline)
                                    End If
                                End If
                            Next
                            Try
                                ' lst and MySource hold the same distinct names as the combo minus
                                ' the placeholder, and MySource feeds suggest-and-append
                                ' completion as the user types.
                                MySource.AddRange(lst.ToArray())
                                Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                                Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception
                            End Try
                        End If
                        ' Resetting to index 0 shows the placeholder and raises
                        ' SelectedIndexChanged, which reloads the group ledgers.
                        Cbo_LoadGroup.SelectedIndex = 0
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    TmpSheet.Select()
                    ' DisplayAlerts is off so deleting the temporary sheet does not prompt for
                    ' confirmation.
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                    Try
                        ' On any failure while reading the sheet, the temporary sheet is still
                        ' removed, ignoring errors if it is already gone.
                        TmpSheet.Delete()
                    Catch
                    End Try
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' Closes the connection only if it was created and is still open (State 0 means
                ' closed), so this cleanup cannot throw over a half-built object.
                If MyconSr IsNot Nothing AndAlso MyconSr.State <> 0 Then MyconSr.Close()
                EndProgressBar()
            End Try
        End If
        ' Restored on every path that does not Exit Sub earlier, including when Rb_All_Ledgers is
        ' unchecked.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
