' Handles the OK button of a ledger import form inside an Excel add-in. It checks that the active
' sheet has data and, for XML output, that a folder is chosen. It then creates, deletes or alters
' ledgers according to the selected radio buttons. Before creating from the current sheet, it
' scans worksheets for two known sample rows and asks the user to confirm. The scan turns off
' ScreenUpdating and DisplayAlerts, and this file restores them only when the scan fails or the
' user declines.
Imports Microsoft.Office.Interop
Partial Public Class Frm_ImportLedgers
    Inherits System.Windows.Forms.Form

    Private Sub btn_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Ok.Click
        ' Captured before the sample check, which selects each worksheet in turn and changes the
        ' active sheet.
        actSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
        ValidateWorksheetIsNotEmpty()
        If workSheetNotEmpty = False Then
            MessageBox.Show("The Current worksheet is empty", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If rb_XML.Checked = True And txt_FolderPath.Text = "" Then
            MessageBox.Show("Please select the folder to save the xml file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            ' Only creating from the current sheet is checked for sample data.
            If rb_Create.Checked = True And rb_CurrentSheet.Checked = True Then
                If CheckIfSampleDataImport() Then
                    Try
                        AppActivate("Microsoft excel")
                    Catch ex As Exception

                    End Try
                    ' Yes falls through to createLedger; any other answer restores Excel settings
                    ' and closes the form without importing.
                    If MessageBox.Show("The selected data is the sample data.Do you still want to import?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Else
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        EndPrb()
                        Close()
                        Exit Sub
                    End If

                End If
                createLedger()
                Me.Close()
            End If

            ' The ledger list is reloaded after deletion so it reflects the removed entry.
            If Rb_delete.Checked = True Then
                DeleteXMLParty()
                LoadLedgers()
            End If

            If rb_Alter.Checked = True Then
                AlterXMLParty()
            End If
            ' AppActivate throws when no window has this title; the error is ignored.
            Try
                AppActivate("Microsoft excel")
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
        Catch ex As Exception
            ' Any failure is swallowed here; only the cursor is reset.
            Globals.ThisAddIn.Application.Cursor = Excel.XlMousePointer.xlDefault
        End Try
    End Sub

    Protected Function CheckIfSampleDataImport() As Boolean
        Try
            ' Nothing as a Boolean is False, so the result stays False unless exactly two matches
            ' are counted.
            CheckIfSampleDataImport = Nothing
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim LedgerCheckVl As String = Nothing
            Dim loopCount As Integer = 1
            Dim sampleColumns As Integer = 0
            loopCount = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For counter As Integer = 1 To loopCount
                ' Selecting a sheet makes it the ActiveSheet, which the reads below rely on.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(counter).Select()
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "Ledger Name" Then
                    Dim ColumnCheck As String = Nothing
                    Dim ColumnCheckValue As String = Nothing
                    For x As Integer = 2 To 3
                        ' An empty cell has no Value and reads as "", which matches no sample row.
                        ColumnCheck = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Range("A" & x).Value)
                        ColumnCheckValue = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Range("B" & x).Value)
                        ' The Airconditioner row needs only to contain the group text, while the
                        ' Building row must match it exactly.
                        If ColumnCheck = "Accum. Dep. on Airconditioner" And ColumnCheckValue.Contains("Accumulated Depreciation on Fixed Assets") Then
                            sampleColumns = sampleColumns + 1
                        ElseIf ColumnCheck = "Accum. Dep. on Building" And ColumnCheckValue = "Accumulated Depreciation on Fixed Assets" Then
                            sampleColumns = sampleColumns + 1
                        End If
                    Next
                End If
            Next

            ' Matches are summed over every sheet with "Ledger Name" in A1. One sheet with both
            ' rows gives 2 and returns True, but two such sheets give 4 and return False.
            If sampleColumns = 2 Then
                CheckIfSampleDataImport = True
            End If
            Return CheckIfSampleDataImport
        Catch ex As Exception
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Could not identify column name in the template.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Function

End Class
