' Fills the ledger checklist with the ledger names from the expenses-group table that contain the
' typed text, read over an ODBC connection. The click handler runs the query through ADODB and
' lands the recordset on a temporary worksheet with a QueryTable. It then copies the name column
' through the clipboard, splits that text into list items and deletes the sheet. Before each
' return, Excel screen updating and alerts are switched back on and the progress bar is ended. The
' radio handler clears the containing-text panel and hides the other two filter panels.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Specific_Expense_Ledgers
    Inherits System.Windows.Forms.Form

    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        Dim SelectedItem As String
        Dim LedgerNameList As Object
        ' Alerts stay off so that the later sheet delete runs without Excel's confirmation prompt,
        ' and updating stays off so that the temporary sheet is not redrawn while it is filled.
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With

        ' Blank or whitespace-only input returns before any connection is opened, and the Excel
        ' settings are restored first.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            With Globals.ThisAddIn.Application
                .ScreenUpdating = True
                .DisplayAlerts = True
            End With
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        STartProgressBar()
        Chk_Containing.Items.Clear()
        Try
            Dim CN1 As Object
            Dim rs As Object
            Dim QT As QueryTable
            Dim SelectedFields1, SingleFile1, Tbl1 As String
            SelectedFields1 = "$Name as [Name]"
            Tbl1 = "LedgerUnderExpensesGroup"
            ContainsLedger = Trim(Txt_Containing.Text)
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN that
                ' matches the host's bitness is opened; any failure here is reported as the source
                ' not being open.
                If IntPtr.Size = 4 Then
                    CN1 = CreateObject("ADODB.Connection")
                    CN1.Open("DSN=TallyODBC_9000;") ' ODBC DSN Name 
                ElseIf IntPtr.Size = 8 Then
                    CN1 = CreateObject("ADODB.Connection")
                    CN1.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                End With
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim I As Integer
            I = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 selects a client-side cursor, and each Open below passes cursor type 1
                ' (keyset) and lock type 3 (optimistic).
                rs.CursorLocation = 3
                If Chk_PrimaryGroup.Checked = True Then
                    SelectedItem = Nothing
                    SelectedItem = Cb_PrimaryGroupList.SelectedItem.ToString()
                    If SelectedItem = "All" Then

                        ' Single quotes in the typed text are doubled, so a name such as
                        ' Director's Fees stays inside the quoted literal; choosing "All" runs the
                        ' same query as leaving the group box unchecked.
                        rs.Open("Select " & SelectedFields1 & " from  " & Tbl1 & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'", CN1, 1, 3)
                    Else
                        ' A specific primary group adds a second condition, so only ledgers under
                        ' that group that also contain the text are returned.
                        rs.Open("Select " & SelectedFields1 & " From " & Tbl1 & " Where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And $_PrimaryGroup = '" & SelectedItem & "'", CN1, 1, 3)
                    End If
                Else
                    rs.Open("Select " & SelectedFields1 & " from  " & Tbl1 & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'", CN1, 1, 3)
                End If
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                End With
                If CN1 IsNot Nothing Then CN1.Close()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            With Globals.ThisAddIn.Application
                Dim TmpSheet As Object = .ActiveWorkbook.Sheets.Add()
                Try
                    ' The sheet is deleted at the end through the reference kept when it was added.
                    .ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception

                End Try
                ' The QueryTable places the field header in row 1 and one name per row below it,
                ' starting at A1 of the new sheet. Refresh does the transfer, after which the
                ' recordset and connection are closed.
                QT = .Worksheets(.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=.Worksheets(.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                QT.Refresh()
                rs.Close()
                CN1.Close()
                CN1 = Nothing

                Try
                    .DisplayAlerts = False
                    .Cells(1, 1).select

                    ' The header cells may carry the source's $ prefix, so the prefix is stripped
                    ' and A1 is then set to Name.
                    LedgerNameList = .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlToRight))
                    LedgerNameList.Select()
                    .Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    SelectedFields1 = "$Name as [Name]"
                    .Cells(1, 1).value = "Name"
                    .ActiveSheet.Range("A2").select

                    ' The block from A2 down to the last filled cell before a gap is taken as the
                    ' name list.
                    LedgerNameList = .ActiveSheet.Range(.Selection, .Selection.End(XlDirection.xlDown))
                    LedgerNameList.Select()

                    .Selection.Copy()
                    Dim clipboard As String
                    Dim lines As String()
                    ' The copied column arrives as one cell per line. Double quotes are removed,
                    ' and Trim drops the trailing line break, so cells Rent and Travel become two
                    ' items with no blank third.
                    clipboard = System.Windows.Forms.Clipboard.GetText()
                    Try
                        clipboard = clipboard.Replace("""", "").Trim()
                    Catch ex As Exception

                    End Try
                    lines = clipboard.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try
                        ' In a VB string comparison an empty string equals Nothing, so an empty
                        ' copy is reported as not found.
                        If clipboard = Nothing Then
                            EndProgressBar()
                            MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            For Each line As String In lines
                                Chk_Containing.Items.Add(line)
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    .DisplayAlerts = False
                    ' Selecting the kept sheet before deleting the selection removes that sheet
                    ' even if its rename failed.
                    TmpSheet.Select()
                    .ActiveWindow.SelectedSheets.Delete()
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                Catch ex As Exception

                    EndProgressBar()
                    .ScreenUpdating = True
                    .DisplayAlerts = True
                End Try
            End With
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        With Globals.ThisAddIn.Application
            .ScreenUpdating = True
            .DisplayAlerts = True
        End With
    End Sub

    ''' <summary>
    ''' Only the checked transition acts: it empties the text box and the list so that no earlier
    ''' results remain, and it leaves only the containing panel visible.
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
End Class
