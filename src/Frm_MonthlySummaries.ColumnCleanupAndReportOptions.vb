' Removes unwanted heading columns, "#N/A" markers and fully empty columns and rows from the
' active Excel sheet, and links the form's report-option checkboxes to each other. The cleanup
' routines act on the live worksheet through Selection and ActiveSheet, so each one selects the
' range it needs before acting and ends with A1 selected where it reselects. The checkbox handlers
' keep detail options consistent with their summary options and turn on the sparkline group when a
' sparkline-related option is ticked.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the "Parent" and "PrimaryGroup" columns only when their checkboxes are unchecked.
    ''' Any exception ends the method without a message, and deletions already made are kept.
    ''' </summary>
    Private Sub Delete_ParentAndPrimaryGroup()
        Try


            Dim RemoveAdd As String

            If Chk_Parent.Checked = False Then
                ' Selecting row 1 makes Selection the header row, so Find only matches headings,
                ' and it matches a whole cell case-insensitively.
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' If the heading is absent, Find returns Nothing and the removal is skipped, so
                ' the PrimaryGroup removal and the final filter refresh still run.
                Dim ParentCell As Object = Globals.ThisAddIn.Application.Selection.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, _
                SearchFormat:=False)
                If ParentCell IsNot Nothing Then
                    ParentCell.Select()

                    RemoveAdd = Globals.ThisAddIn.Application.Selection.Address
                    ' Address returns the found cell's absolute address, and the REMOVEALPHA
                    ' result is used as both ends of the Columns("x:x") reference.
                    RemoveAdd = GlobalVariable1.REMOVEALPHA(RemoveAdd)
                    ' Deleting shifts every later column one place left, so the PrimaryGroup
                    ' heading is searched for again below rather than located in advance.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(RemoveAdd & ":" & RemoveAdd & "").EntireColumn.Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' AutoFilter with no arguments toggles the filter on the current region, so
                    ' two calls leave the on/off state as it was. If the filter was on, it is
                    ' removed and rebuilt over the narrower header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                End If
            End If

            ' Runs after the Parent step, so its search sees the header row as it stands after any
            ' earlier deletion.
            If Chk_PrimaryGroup.Checked = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Dim PrimaryGroupCell As Object = Globals.ThisAddIn.Application.Selection.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, _
                SearchFormat:=False)
                If PrimaryGroupCell IsNot Nothing Then
                    PrimaryGroupCell.Select()
                    RemoveAdd = Globals.ThisAddIn.Application.Selection.Address
                    RemoveAdd = GlobalVariable1.REMOVEALPHA(RemoveAdd)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(RemoveAdd & ":" & RemoveAdd & "").EntireColumn.Delete()

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                End If
            End If

            ' This final toggle pair runs whatever the checkboxes are, so the filter always ends
            ' in its starting state with A1 selected.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Blanks every cell whose entire content matches "#N/A", and a cell with "#N/A" inside longer
    ''' text is left alone. There is no Try, so a failure reaches the caller.
    ''' </summary>
    Private Sub RemoveNotApplicable()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, _
        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub
    Private Sub Del_EmpCol()
        Try
            'delete empty column
            Dim i As Long
            ' Walks from the right so that a deletion only shifts columns already checked. For
            ' example, with five used columns and column 3 empty, columns 5, 4 and then 3 are
            ' visited, and only columns that were already checked move left.
            For i = CLng(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count) To 1 Step -1
                ' CountA of zero means the column holds no value of any kind, so a column whose
                ' only content is a formula is kept.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                End If
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes fully empty rows from the bottom up, for the same reason as the column pass, and
    ''' then saves the workbook. Errors are swallowed, so a failed save is not reported.
    ''' </summary>
    Private Sub EmptyRows()
        Try
            Dim i As Long
            For i = CLng(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count) To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(i).EntireRow.Delete()
                End If
            Next i
            ' Turning alerts off lets Save run without an Excel prompt blocking it.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A detail option needs its summary, so ticking it also ticks the All Ledgers summary.
    ''' Unticking the detail leaves the summary as it is.
    ''' </summary>
    Private Sub Chk_MonthlyColPercAllLedgers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_MonthlyColPercAllLedgers.CheckedChanged
        If Me.Chk_MonthlyColPercAllLedgers.Checked = True Then
            Me.Chk_MonthlySummaryAllLedgers.Checked = True
        End If
    End Sub
    Private Sub Chk_MonthlyColExpLedgers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_MonthlyColExpLedgers.CheckedChanged
        If Me.Chk_MonthlyColExpLedgers.Checked = True Then
            Me.Chk_MonthlySummaryExpLedgers.Checked = True
        End If
    End Sub
    Private Sub Chk_MonthlyColNettTrans_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_MonthlyColNettTrans.CheckedChanged
        If Me.Chk_MonthlyColNettTrans.Checked = True Then
            Me.Chk_MonthlySummaryAllLedgers.Checked = True
        End If
    End Sub
    Private Sub Chk_MonthlyNettTransExpenses_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_MonthlyNettTransExpenses.CheckedChanged
        If Me.Chk_MonthlyNettTransExpenses.Checked = True Then
            Me.Chk_MonthlySummaryExpLedgers.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Unticking a summary clears its dependent detail options. The CheckedChanged events this
    ''' raises carry False, so they do not tick the summary again.
    ''' </summary>
    Private Sub Chk_MonthlySummaryAllLedgers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_MonthlySummaryAllLedgers.CheckedChanged
        If Me.Chk_MonthlySummaryAllLedgers.Checked = False Then
            Me.Chk_MonthlyColPercAllLedgers.Checked = False
            Me.Chk_MonthlyColNettTrans.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' This mirrors the All Ledgers rule for the expense summary and its two dependent options.
    ''' </summary>
    Private Sub Chk_MonthlySummaryExpLedgers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_MonthlySummaryExpLedgers.CheckedChanged
        If Me.Chk_MonthlySummaryExpLedgers.Checked = False Then
            Me.Chk_MonthlyColExpLedgers.Checked = False
            Me.Chk_MonthlyNettTransExpenses.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Ticking any sparkline-related option enables the sparkline group and ticks all three styles.
    ''' Unticking it leaves the group enabled and the styles ticked.
    ''' </summary>
    Private Sub Chk_PercAllSparkline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_PercAllSparkline.CheckedChanged
        If Me.Chk_PercAllSparkline.Checked = True Then
            Me.Grp_Sparkline.Enabled = True
            Me.Chk_SL_Line.Checked = True
            Me.Chk_SL_Column.Checked = True
            Me.Chk_SL_WinLoss.Checked = True
        End If
    End Sub
    Private Sub Chk_PercExpSparkline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_PercExpSparkline.CheckedChanged
        If Me.Chk_PercExpSparkline.Checked = True Then
            Me.Grp_Sparkline.Enabled = True
            Me.Chk_SL_Line.Checked = True
            Me.Chk_SL_Column.Checked = True
            Me.Chk_SL_WinLoss.Checked = True
        End If
    End Sub
    Private Sub Chk_NettAllSparkline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_NettAllSparkline.CheckedChanged
        If Me.Chk_NettAllSparkline.Checked = True Then
            Me.Grp_Sparkline.Enabled = True
            Me.Chk_SL_Line.Checked = True
            Me.Chk_SL_Column.Checked = True
            Me.Chk_SL_WinLoss.Checked = True
        End If
    End Sub
    Private Sub Chk_NettExpSparkline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_NettExpSparkline.CheckedChanged
        If Me.Chk_NettExpSparkline.Checked = True Then
            Me.Grp_Sparkline.Enabled = True
            Me.Chk_SL_Line.Checked = True
            Me.Chk_SL_Column.Checked = True
            Me.Chk_SL_WinLoss.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' The inventory quantity and value options use the same sparkline rule as the percentage and
    ''' nett options above.
    ''' </summary>
    Private Sub Chk_Inv_CBQty_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Inv_CBQty.CheckedChanged
        If Me.Chk_Inv_CBQty.Checked = True Then
            Me.Grp_Sparkline.Enabled = True
            Me.Chk_SL_Line.Checked = True
            Me.Chk_SL_Column.Checked = True
            Me.Chk_SL_WinLoss.Checked = True
        End If
    End Sub
    Private Sub Chk_Inv_CBValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Inv_CBValue.CheckedChanged
        If Me.Chk_Inv_CBValue.Checked = True Then
            Me.Grp_Sparkline.Enabled = True
            Me.Chk_SL_Line.Checked = True
            Me.Chk_SL_Column.Checked = True
            Me.Chk_SL_WinLoss.Checked = True
        End If
    End Sub

End Class
