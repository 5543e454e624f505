' Fills the Chk_Containing checklist with ledger names whose Name contains the text typed in
' Txt_Containing. When Rb_All_Ledgers is checked it searches ListofAllLedgers; otherwise it
' searches LedgerUnderExpensesGroup. Each branch runs a Contains query over an ADO connection to
' an ODBC data source and writes the result into a temporary worksheet through an Excel
' QueryTable. It then copies the name column to the clipboard and splits that text into list
' items. The temporary sheet is deleted afterwards, through DeleteTempSheet when a step fails, and
' Excel screen updating and alerts stay off from the start until the method leaves.
Imports Microsoft.Office.Interop

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    Private Sub LoadContainsLedger()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Input made only of whitespace counts as blank. This exit turns the Excel flags back on
        ' itself, because the Return skips the restore at the end of the method.
        If Trim(Txt_Containing.Text) = "" Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        GlobalVariable1.STartProgressBar()
        ' The checklist is cleared only after the input check passes, so each search replaces the
        ' previous items and a failed query leaves the list empty.
        Chk_Containing.Items.Clear()

        ' Both branches run the same steps and differ only in the collection they query.
        If Rb_All_Ledgers.Checked Then
            ' Declared outside the Try so the outer Catch can pass it to DeleteTempSheet. It stays
            ' Nothing until Sheets.Add has run, and DeleteTempSheet then has nothing to remove.
            Dim TmpSheet As Object = Nothing

            Try
                Dim col_Names As String = Nothing
                Dim QueryName As String = Nothing
                Dim CollectionName As String = Nothing

                col_Names = "$Name as [Name]"
                CollectionName = "ListofAllLedgers"
                ' The trimmed search text is also stored in the form-level ContainsLedger field.
                ContainsLedger = Trim(Txt_Containing.Text)

                Dim CompanyHeaderConnection = Nothing
                Dim CompanyHeaderCommand = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is
                    ' picked to match the bitness of the running process.
                    If IntPtr.Size = 4 Then
                        CompanyHeaderConnection = CreateObject("ADODB.Connection")
                        CompanyHeaderConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        CompanyHeaderConnection = CreateObject("ADODB.Connection")
                        CompanyHeaderConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open the connection is reported with the same message, and
                    ' the method returns before a sheet has been created.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try

                Dim rsCount As Integer = 1

                Try
                    CompanyHeaderCommand = CreateObject("ADODB.Recordset")
                    ' In ADO, CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic, so the result set is held on the client
                    ' side.
                    CompanyHeaderCommand.CursorLocation = 3
                    ' Single quotes in the search text are doubled so the text stays inside the
                    ' string literal. For example, Bank's becomes 'Bank''s' in the where clause.
                    CompanyHeaderCommand.Open("Select " & col_Names & " from " & CollectionName & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'", CompanyHeaderConnection, 1, 3)

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    ' The connection opened above is closed before returning, because this exit
                    ' skips the Close calls further down.
                    CompanyHeaderConnection.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try

                ' Replace [] If Tally is Contains Old companyName and new company name
                '==================================================================                                    
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                '==================================================================  


                With Globals.ThisAddIn.Application.ActiveWorkbook
                    TmpSheet = .Sheets.Add()
                End With

                Try
                    ' Sheets.Add leaves the new sheet active. A failed rename is ignored, and the
                    ' delete further down goes through the reference kept above.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try

                ' Indexing Worksheets by the active sheet's index resolves to the sheet just
                ' added. Anchoring the QueryTable at A1 puts the field headers in row 1 and the
                ' names from A2 down, which the clipboard steps below depend on.
                With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(CompanyHeaderCommand, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    Try
                        ' Refresh pulls the recordset rows into the sheet. If it fails, the
                        ' connection is closed and the exception is rethrown to the outer Catch,
                        ' which deletes the temporary sheet.
                        .Refresh()
                    Catch
                        CompanyHeaderConnection.Close()
                        Throw
                    End Try

                End With

                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                CompanyHeaderConnection.Close()
                CompanyHeaderConnection = Nothing


                'Ledger Name Instert in Sheet by Clip board


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Row 1 is selected from A1 to the last filled header cell, every $ in it is
                    ' removed, and then A1 is set to Name directly.
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    col_Names = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    ' The selection runs from A2 down to the last contiguous filled cell in column
                    ' A, so the copy puts the returned names on the clipboard one per line.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy()

                    Dim AppendText As String = Clipboard.GetText()
                    Try
                        ' Every double quote character is removed, and Trim strips the line break
                        ' that the copy leaves after the last name.
                        AppendText = AppendText.Replace(Chr(34), "").Trim()

                    Catch ex As Exception

                    End Try

                    ' For example, cells Rent and Rent Paid arrive as Rent, line break, Rent Paid.
                    ' After trimming, splitting on Environment.NewLine gives exactly two entries.
                    Dim SearchLIst() As String = AppendText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try

                        ' In Visual Basic a string compared with Nothing is also equal to an empty
                        ' string. So clipboard text that is empty after trimming shows Ledgername
                        ' not found and adds no items.
                        If AppendText = Nothing Then
                            GlobalVariable1.EndProgressBar()
                            MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            For Each STR As String In SearchLIst
                                ' Names already in the checklist are skipped, and so are empty
                                ' entries such as blank lines, so each name appears once.
                                If Chk_Containing.Items.Contains(STR) Then
                                Else
                                    If STR = Nothing Then
                                    Else
                                        Chk_Containing.Items.Add(STR)
                                    End If
                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    ' Alerts stay off so that Excel deletes the sheet without asking for
                    ' confirmation.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selecting TmpSheet makes it the selected sheet, so SelectedSheets.Delete
                    ' removes the temporary sheet rather than whichever sheet the user had open.
                    TmpSheet.Select
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception
                    ' A failure while reading the sheet or the clipboard deletes the temporary
                    ' sheet, shows the exception text and turns the Excel flags back on here.
                    GlobalVariable1.EndProgressBar()
                    DeleteTempSheet(TmpSheet)
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try


                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                ' This catches errors from adding the sheet and the rethrown Refresh failure. The
                ' Excel flags are turned back on by the lines after End If, which this path still
                ' reaches.
                GlobalVariable1.EndProgressBar()
                DeleteTempSheet(TmpSheet)
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Else
            Dim TmpSheet As Object = Nothing
            Try
                Dim col_Names As String = Nothing
                Dim QueryName As String = Nothing
                Dim CollectionName As String = Nothing

                col_Names = "$Name as [Name]"
                ' Only names in the LedgerUnderExpensesGroup collection are searched in this
                ' branch. Every other step matches the branch above.
                CollectionName = "LedgerUnderExpensesGroup"
                ContainsLedger = Trim(Txt_Containing.Text)

                Dim CompanyHeaderConnection = Nothing
                Dim CompanyHeaderCommand = Nothing

                Try
                    If IntPtr.Size = 4 Then
                        CompanyHeaderConnection = CreateObject("ADODB.Connection")
                        CompanyHeaderConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        CompanyHeaderConnection = CreateObject("ADODB.Connection")
                        CompanyHeaderConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' As in the first branch, any failure to open the connection returns with the
                    ' Excel flags restored and no sheet created.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try

                Dim rsCount As Integer = 1


                Try
                    CompanyHeaderCommand = CreateObject("ADODB.Recordset")
                    CompanyHeaderCommand.CursorLocation = 3
                    ' Quotes in the search text are doubled here in the same way, and the query
                    ' result is again held in a client-side recordset.
                    CompanyHeaderCommand.Open("Select " & col_Names & " from  " & CollectionName & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'", CompanyHeaderConnection, 1, 3)

                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    ' The connection is closed before returning, because this exit skips the Close
                    ' calls below.
                    CompanyHeaderConnection.Close()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try


                ' Replace [] If Tally is Contains Old companyName and new company name
                '==================================================================                                    
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                With Globals.ThisAddIn.Application.ActiveWorkbook
                    ' The reference returned by Sheets.Add is what the cleanup uses, so a failed
                    ' rename below does not stop the sheet from being deleted.
                    TmpSheet = .Sheets.Add()
                End With

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try

                With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(CompanyHeaderCommand, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    Try
                        ' A Refresh failure closes the connection and rethrows, so the outer Catch
                        ' still deletes the temporary sheet.
                        .Refresh()
                    Catch
                        CompanyHeaderConnection.Close()
                        Throw
                    End Try

                End With

                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                CompanyHeaderConnection.Close()
                CompanyHeaderConnection = Nothing


                'Ledger Name Instert in Sheet by Clip board


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                    ' The header row is cleaned the same way: every $ is stripped, and then A1 is
                    ' set to Name.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    col_Names = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    ' The names from A2 down to the last contiguous filled cell are copied, one
                    ' name per clipboard line.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy()

                    Dim AppendText As String = Clipboard.GetText()
                    Try
                        AppendText = AppendText.Replace(Chr(34), "").Trim()

                    Catch ex As Exception

                    End Try

                    ' Splitting on Environment.NewLine gives one entry per name once the quotes
                    ' and the trailing line break are gone.
                    Dim SearchLIst() As String = AppendText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try

                        If AppendText = Nothing Then
                            GlobalVariable1.EndProgressBar()
                            MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' Duplicate and empty entries are skipped here too, so each ledger
                            ' name is listed once.
                            For Each STR As String In SearchLIst
                                If Chk_Containing.Items.Contains(STR) Then
                                Else
                                    If STR = Nothing Then
                                    Else
                                        If STR = Nothing Then
                                        Else
                                            Chk_Containing.Items.Add(STR)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Selecting TmpSheet before SelectedSheets.Delete makes the delete remove only
                    ' the temporary sheet, with no confirmation prompt while alerts are off.
                    TmpSheet.Select
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    DeleteTempSheet(TmpSheet)
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                ' The progress bar is stopped on the success path and also after the inner Catch
                ' has handled a failure.
                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' The outer Catch deletes the temporary sheet if Sheets.Add got that far. The
                ' Excel flags are then turned back on by the lines after End If.
                DeleteTempSheet(TmpSheet)
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        End If

        ' Reached after either branch completes or after its outer Catch. It turns back on the
        ' Excel flags that were switched off at the start.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Deletes a temporary sheet while an error is being handled. Nothing means Sheets.Add never
    ''' ran, so there is nothing to delete. Alerts are turned off so Delete does not prompt, and any
    ''' failure is ignored so the caller can still show its own message. DisplayAlerts is left off
    ''' here, and the callers turn it back on.
    ''' </summary>
    Private Sub DeleteTempSheet(ByVal TempSheet As Object)
        If TempSheet Is Nothing Then Return
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            TempSheet.Delete()
        Catch ex As Exception
        End Try
    End Sub

End Class
