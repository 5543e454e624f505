' Looks up ledgers whose names contain the typed text through the Tally ODBC source and lists them
' as checkable items. An ADODB recordset feeds an Excel QueryTable on a temporary sheet, and the
' name column is read back through the clipboard and split into lines for Chk_Containing. Screen
' updating and alerts are switched off while the work runs and switched back on before the
' handler's exits. The two select-all checkboxes pass their list to SelectAll or UnSelectAll, and
' a key handler keeps the ledger combo from dropping down.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Win32.TaskScheduler.TaskDefinition
Imports Mixpanel
Partial Public Class Frm_SpecificRevenueLedgers
    Inherits System.Windows.Forms.Form

    'Ledgername Contains with button Calling Btn_LoadLedger_Click
    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        ' Alerts stay off so that deleting the temporary sheet later does not raise a confirmation
        ' prompt.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Blank or whitespace-only input stops here, before any connection is opened.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            Dim objConn = Nothing
            Try
                STartProgressBar()
                Chk_Containing.Items.Clear()
                Dim fields As String = Nothing
                Dim tbls As String = Nothing

                Dim Cnd As String = Nothing
                fields = "$Name as [Name]"
                tbls = "ListofAllLedgers"
                ' The trimmed text is stored in ContainsLedger, and each query escapes single
                ' quotes in it, so O'Neil is sent as O''Neil.
                ContainsLedger = Trim(Txt_Containing.Text)

                Dim Parentxl1 As Excel.QueryTable

                Dim objRs = Nothing
                Dim i As Integer

                Try
                    ' Process bitness picks the DSN: a 4-byte pointer means a 32-bit process and
                    ' uses the 32-bit DSN, and an 8-byte pointer uses the 64-bit DSN.
                    If IntPtr.Size = 4 Then
                        objConn = CreateObject("ADODB.Connection")
                        objConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        objConn = CreateObject("ADODB.Connection")
                        objConn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub

                End Try

                i = 1
                Dim SQLSELECT As String
                Try
                    objRs = CreateObject("ADODB.Recordset")
                    ' A CursorLocation of 3 gives a client-side cursor, and the open arguments 1
                    ' and 3 request a keyset cursor with optimistic locking.
                    objRs.CursorLocation = 3
                    ' An unchecked box, or the choice "All", filters on the six income, expense,
                    ' purchase and sales primary groups; any other choice filters on that one
                    ' group.
                    If Chk_PrimaryGroup.Checked Then
                        SQLSELECT = Nothing
                        SQLSELECT = Cb_PrimaryGroupList.SelectedItem.ToString
                        If SQLSELECT = "All" Then
                            objRs.Open("Select " & fields & " From  " & tbls & " Where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')", objConn, 1, 3)
                        Else
                            objRs.Open("Select " & fields & " From " & tbls & " Where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And $_PrimaryGroup = '" & SQLSELECT.Replace("'", "''") & "'", objConn, 1, 3)
                        End If
                    Else
                        objRs.Open("Select " & fields & " From  " & tbls & " Where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')", objConn, 1, 3)
                    End If
                    Try
                        ' Errors from HttpReplace are swallowed here and at the second call, so
                        ' they never stop the load.
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    objConn.Close()
                    Exit Sub

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' The added sheet becomes the active sheet, and the ActiveSheet references below
                ' rely on that.
                Dim tmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming fails if a sheet called ContainsLedger already exists; the error is
                    ' ignored and the sheet keeps its default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try

                ' The QueryTable is anchored at A1 of the active sheet, and it holds no rows until
                ' Refresh runs.
                Parentxl1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                Parentxl1.Refresh()
                ' The recordset and connection can be closed after Refresh because the rows now
                ' sit on the sheet.
                objRs.Close()
                objConn.Close()
                objConn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ' Dollar signs are stripped only from the header cells, from A1 to the last
                    ' filled cell on its right.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
         SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
         ReplaceFormat:=False)

                    fields = "$Name as [Name]"
                    ' A1 is overwritten with a fixed header, and only the data rows from A2 down
                    ' are copied.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    ' The copied range comes back as text with one cell per line, and the list is
                    ' built from that text.
                    Dim LedgerList As String = System.Windows.Forms.Clipboard.GetText()
                    Try
                        ' Trimming drops the trailing line break, so the split yields no empty
                        ' last item: "Rent A", a line break, "Rent B" and a line break give two
                        ' entries.
                        LedgerList = LedgerList.Replace(Chr(34), "").Trim
                    Catch ex As Exception
                    End Try
                    Dim linebyline As String() = LedgerList.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try
                        ' In VB, a String compared with Nothing also equals an empty string, so an
                        ' empty copy is reported as not found.
                        If LedgerList = Nothing Then
                            EndProgressBar()
                            MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            For Each strLine As String In linebyline
                                Chk_Containing.Items.Add(strLine)
                            Next
                        End If
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected and removed through the selected sheets, and
                    ' alerts are off so no prompt appears.
                    tmpSheet.Select()

                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception
                    ' If any sheet step fails, the temporary sheet is still deleted where possible
                    ' and Excel's display settings are restored before the message.
                    EndProgressBar()
                    Try
                        tmpSheet.Delete()
                    Catch
                    End Try
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' A State of 1 means the ADODB connection is open, so it is closed only in that
                ' case.
                If objConn IsNot Nothing AndAlso objConn.State = 1 Then objConn.Close()
                EndProgressBar()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If
    End Sub
    'Ledgername Contains SelectAll Checked 
    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        ' Checking the box selects every ledger in the containing list, and unchecking it clears
        ' them.
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        ElseIf Chk_Con_SelectAll.Checked = False Then
            UnSelectAll(Chk_Containing)
        End If
    End Sub
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        ElseIf Chk_SelectAll.Checked = False Then
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub
    'To Disabled Combo Box Values Manually changed
    Private Sub Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        ' Closing the dropdown on each key press stops the list from opening in response to
        ' typing.
        Cbo_LedgerName.DroppedDown = False
    End Sub
End Class
