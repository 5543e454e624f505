' Code behind the cash and bank transaction form that works on the active Excel sheet through the
' add-in's Application object and switches which option panels the form shows. One routine takes
' the ledger names listed down column B and the Parent and PrimaryGroup header columns. It reads
' every ledger's name, parent and primary group over ODBC and writes those two values onto each
' sheet row whose name matches. Other routines tidy the sheet by removing a repeated header row
' and deleting empty columns. The event handlers keep group boxes and check boxes visible or
' hidden to match the radio buttons and check boxes.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports System.Management
Imports System.Data.Odbc
Imports Newtonsoft.Json


Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A value of "Date" in A2 means the header row appears a second time, directly under row 1.
    ''' Row 2 is deleted with the rows below shifting up, and A1 is selected again. Alerts and
    ''' screen updating are switched off here and not turned back on.
    ''' </summary>
    Private Sub Delete_DupHeader()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim CellValue As String = Nothing
        CellValue = Globals.ThisAddIn.Application.Range("A2").Value
        If CellValue = "Date" Then
            Globals.ThisAddIn.Application.Rows("2:2").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.Range("A1").Select()
        End If
    End Sub

    ''' <summary>
    ''' Wired to both Click and CheckedChanged, so it may run twice for one click. The result is the
    ''' same either way, because the panel's visibility always follows Checked.
    ''' </summary>
    Private Sub Chk_BBOBCB_Click(sender As Object, e As EventArgs) Handles Chk_BBOBCB.Click, Chk_BBOBCB.CheckedChanged
        If Chk_BBOBCB.Checked = True Then
            Grp_OBCB.Visible = True
        ElseIf Chk_BBOBCB.Checked = False Then
            Grp_OBCB.Visible = False
        End If

    End Sub

    Private Sub Add_ParentPriGrp_OBCB()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim FindFrom As String = Nothing
        Dim FindTo As String = Nothing
        Try
            Globals.ThisAddIn.Application.Range("A2").Select()
            ' The search starts after A2 and goes by rows, matching any part of a cell's formula
            ' and ignoring case. If nothing is found, Find returns Nothing and Select throws. The
            ' Catch then leaves FindFrom, and also FindTo, as Nothing.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="Parent", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            FindFrom = Globals.ThisAddIn.Application.Selection.Address
            ' The result of REMOVEALPHA is later joined to a row number to build a cell reference
            ' for the Parent column.
            FindFrom = GlobalVariable1.REMOVEALPHA(FindFrom)
            Globals.ThisAddIn.Application.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Find(What:="PrimaryGroup", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            FindTo = Globals.ThisAddIn.Application.Selection.Address
            FindTo = GlobalVariable1.REMOVEALPHA(FindTo)
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        ' Selects from B2 down to the last cell before the first blank, so the list stops at any
        ' gap in column B.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        ' Copied cells arrive as text with one line per cell. Trim then strips the trailing line
        ' break, so the split does not add an empty last entry.
        Dim rawDisplayUrl = Clipboard.GetText()
        Try
            rawDisplayUrl = rawDisplayUrl.Replace(Chr(34), "").Trim
            GlobalVariable1.HttpReplace()
        Catch ex As Exception

        End Try
        ' The list is rebuilt on each run. Entry i belongs to sheet row i + 2, because the copy
        ' started at B2.
        AryLedgerName.Clear()
        ' With empty clipboard text the list stays empty, and the matching loop below writes
        ' nothing.
        If rawDisplayUrl = vbNullString Then
        Else
            Dim LedgerName() As String = rawDisplayUrl.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
            For Each value As String In LedgerName
                AryLedgerName.Add(value)
            Next
        End If

        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.Range("A2").Select()
        Try
            Dim Tallycon As New Odbc.OdbcConnection()
            Dim DT As New Data.DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks the DSN
                ' that matches the process.
                If IntPtr.Size = 4 Then
                    Tallycon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Tallycon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim sql As String = Nothing
            ' The three columns come back in this order and are read by position as row(0), row(1)
            ' and row(2).
            sql = "Select $Name,$Parent,$_PrimaryGroup from ListofAllLedgers"
            Try
                Tallycon.Open()
                Dim adapter As New OdbcDataAdapter(sql, Tallycon)
                adapter.Fill(DT)
            Finally
                ' The connection is closed even when Fill fails. That exception then reaches the
                ' outer Catch, and no cells are written.
                Tallycon.Close()
            End Try
            For Each row As System.Data.DataRow In DT.Rows
                For AryCount As Integer = 0 To AryLedgerName.Count - 1 Step 1
                    ' Each ledger read over ODBC is checked against every sheet entry, so a name
                    ' repeated on the sheet is filled in on every row where it appears. Both names
                    ' are lowercased before the comparison, so it ignores case.
                    If LCase(row(0)) = LCase(AryLedgerName(AryCount).ToString) Then
                        Dim CELLREF As String = Nothing
                        Dim CELLREF_PriGrp As String = Nothing
                        ' Example: AryCount 3 points at sheet row 5, so the Parent value goes into
                        ' the Parent column's reference followed by "5".
                        CELLREF = FindFrom & (AryCount + 2).ToString
                        CELLREF_PriGrp = FindTo & (AryCount + 2).ToString
                        Globals.ThisAddIn.Application.ActiveSheet.Range(CELLREF).Select()
                        ' The value is assigned through FormulaR1C1, so text beginning with "="
                        ' would be entered as a formula.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = row(1)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(CELLREF_PriGrp).Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = row(2)
                    Else

                    End If
                Next
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The TCAAT flags are only set here and are not cleared when a box is unchecked. Choosing the
    ''' detail summary unchecks and disables Chk_CashAndBank_TL, then opens the summary form
    ''' modally.
    ''' </summary>
    Private Sub Chk_Details_Summary_Click(sender As Object, e As EventArgs) Handles Chk_Details_Summary.Click
        If Chk_ShowNarrations.Checked Then
            TCAAT_Narration = "Narration"
        End If
        If Chk_PartyLedName.Checked Then
            TCAAT_PartyName = "PartyName"
        End If
        If Chk_Trans_Parent.Checked Then
            TCAAT_Parent = "TransParent"
        End If
        If Chk_Trans_PriGrp.Checked Then
            TCAAT_PriGrp = "TransPriGrp"
        End If
        If Chk_TransType.Checked Then
            TCAAT_TransType = "TransType"
        End If
        If Chk_Details_Summary.Checked Then
            Chk_CashAndBank_TL.Checked = False
            Chk_CashAndBank_TL.Enabled = False
            Dim DrillDown As New Frm_Trans_Summary
            DrillDown.ShowDialog()
        Else
            Chk_CashAndBank_TL.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same logic as the handler for Rb_SL_All, so the state follows whichever radio is checked.
    ''' Choosing Specific also checks Chk_SelectAll, and its handler then runs SelectAll.
    ''' </summary>
    Private Sub Rb_SL_Specific_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SL_Specific.CheckedChanged
        If Rb_SL_Specific.Checked Then
            Chk_Grpledger.Visible = True
            Chk_SelectAll.Visible = True
            Chk_SelectAll.Checked = True
        ElseIf Rb_SL_All.Checked Then
            Chk_Grpledger.Visible = False
            Chk_SelectAll.Visible = False
        End If
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked Then
            SelectAll(Chk_Grpledger)
        Else
            UnSelectAll(Chk_Grpledger)
        End If
    End Sub

    Private Sub Rb_SL_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SL_All.CheckedChanged
        If Rb_SL_Specific.Checked Then
            Chk_Grpledger.Visible = True
            Chk_SelectAll.Visible = True
            Chk_SelectAll.Checked = True
        ElseIf Rb_SL_All.Checked Then
            Chk_Grpledger.Visible = False
            Chk_SelectAll.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Walks from the used range's column count down to 1, so each deletion shifts only columns
    ''' already checked. Example: if column 3 of 5 is empty, the loop checks 5 and 4, deletes 3,
    ''' then checks 2 and 1.
    ''' </summary>
    Private Sub Del_EmpCol()
        Try
            Dim ColCount As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim ColumnDetector As Long
            For ColumnDetector = ColCount To 1 Step -1
                With Globals.ThisAddIn.Application.WorksheetFunction
                    If .CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnDetector)) = 0 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ColumnDetector).EntireColumn.Delete()
                    End If
                End With

            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim QuickTip As New Frm_TCAAT_TipOftheDay
        QuickTip.ShowDialog()
    End Sub

    ''' <summary>
    ''' Each of the three radio handlers acts only when its own button becomes checked and ignores
    ''' the unchecked event. Exactly one of the three transaction group boxes is left visible.
    ''' </summary>
    Private Sub Rb_CashBankTransactions_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_CashBankTransactions.CheckedChanged
        If Rb_CashBankTransactions.Checked = True Then
            Grp_CashBankTransations.Visible = True
            Grp_BankTransactions.Visible = False
            Grp_CashTransactions.Visible = False
        End If
    End Sub

    Private Sub Rb_CashTransactions_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_CashTransactions.CheckedChanged
        If Rb_CashTransactions.Checked = True Then
            Grp_CashBankTransations.Visible = False
            Grp_BankTransactions.Visible = False
            Grp_CashTransactions.Visible = True
        End If
    End Sub

    Private Sub Rb_BankTransactions_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_BankTransactions.CheckedChanged
        If Rb_BankTransactions.Checked = True Then
            Grp_CashBankTransations.Visible = False
            Grp_BankTransactions.Visible = True
            Grp_CashTransactions.Visible = False
        End If
    End Sub

End Class
