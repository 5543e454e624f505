' Fills the Chk_Containing checklist with ledger names that contain the text typed in
' Txt_Containing, read from an ODBC data source through ADO and staged on a temporary Excel sheet.
' Excel screen updating and alerts are off while it runs and are switched back on along every exit
' path. When Rb_All_Ledgers is checked, it opens a connection, runs a filtered query into a
' recordset, and loads the rows through a QueryTable. It then copies the name column through the
' clipboard, splits it into lines and deletes the sheet. If Rb_All_Ledgers is not checked, the
' progress bar is only stopped.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    Private Sub LoadContainsLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        ' Trim makes whitespace-only input count as empty, so the user is prompted before any
        ' connection is tried.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End If
        STartProgressBar()
        ' The list is cleared first, so it shows only this search's results, and it stays empty if
        ' the search fails.
        Chk_Containing.Items.Clear()
        If Rb_All_Ledgers.Checked = True Then
            Dim TmpSheet As Object = Nothing
            Try
                Dim sFetch As String = Nothing
                Dim sCompany As String = Nothing
                Dim sType As String = Nothing
                sFetch = "$Name as [Name]"
                sType = "ListofAllLedgers"
                ContainsLedger = Trim(Txt_Containing.Text)
                Dim qt As QueryTable
                Dim oConn
                Dim oRecordSet
                Dim intResults As Integer
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is
                    ' picked to match the bitness Excel runs with.
                    If (IntPtr.Size = 4) Then
                        oConn = CreateObject("ADODB.Connection")
                        oConn.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then
                        oConn = CreateObject("ADODB.Connection")
                        oConn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                intResults = 1
                Try
                    oRecordSet = CreateObject("ADODB.Recordset")
                    ' 3 selects a client-side cursor, and the Open call passes 1 and 3, which are
                    ' the ADO keyset cursor and optimistic lock values.
                    oRecordSet.CursorLocation = 3
                    ' Keeps names that contain the typed text and whose parent contains Bank or
                    ' Cash. Doubling each single quote keeps it inside the literal, so a'b is sent
                    ' as 'a''b'.
                    oRecordSet.Open("Select " + CStr(sFetch) + " from " + CStr(sType) + " where $Name Contains '" + CStr(ContainsLedger).Replace("'", "''") + "' And ($Parent Contains 'Bank' Or $Parent Contains 'Cash')", oConn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    oConn.Close()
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
                ' Sheets.Add makes the new sheet active, which the later ActiveSheet references
                ' depend on. If renaming fails, for example because the name is taken, the sheet
                ' keeps its default name.
                TmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception

                End Try
                ' The QueryTable writes the recordset to the active sheet starting at A1, with the
                ' header in row 1.
                qt = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                ' The rows are on the sheet after Refresh, so the connection is no longer needed. It
                ' is closed also when Refresh fails.
                Try
                    qt.Refresh()
                Finally
                    oConn.Close()
                End Try
                oConn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    ' Removes "$" from the header cells between A1 and the last filled cell to its
                    ' right, and then A1 is set to "Name".
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    sFetch = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The range runs from A2 down to the last cell before the first blank. Copying
                    ' it puts the names on the clipboard as text, one per line.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim sTmp As String = Clipboard.GetText
                    Try
                        ' Quotes are stripped and the text is trimmed, which drops the trailing
                        ' newline that the copy adds.
                        sTmp = sTmp.Replace("""", "").Trim
                    Catch ex As Exception

                    End Try
                    ' For example, "Cash A" + NewLine + "Cash B" splits into two entries.
                    Dim Lines() As String = sTmp.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try
                        If sTmp = vbNullString Then
                            EndProgressBar()
                            MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' Duplicates and blank lines are skipped, so each name is added once.
                            For Each line In Lines
                                If Chk_Containing.Items.Contains(line) Then
                                    Continue For
                                ElseIf line = vbNullString Then
                                    Continue For
                                Else
                                    Chk_Containing.Items.Add(line)
                                End If
                            Next
                        End If
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected and then deleted as the selected sheet.
                    ' Alerts are off so Excel asks for no confirmation.
                    TmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' A failure anywhere above removes the staging sheet if it was created, then shows
                ' the error text.
                If TmpSheet IsNot Nothing Then TmpSheet.Delete()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Else
            EndProgressBar()
        End If
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
