' Fills the Chk_Containing checklist with Tally ledger names that contain the text typed in
' Txt_Containing and whose parent contains 'Bank' or 'Cash'. When Rb_All_Ledgers is checked, it
' opens an ADODB connection, queries the ledger list into a recordset, and loads it onto a
' temporary worksheet through a QueryTable. It then reads the name column back through the
' clipboard and deletes the sheet. Excel screen updating and alert prompts stay off during the run
' and are switched back on before each exit.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.InteropServices

Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    Private Sub LoadContainsLedger()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        ' Blank or whitespace-only input stops before any connection is opened. The settings are
        ' restored here because Return skips the restore at the end of the method.
        If Trim(Txt_Containing.Text) = "" Then

            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Return
        End If
        STartProgressBar()
        ' The list is cleared before querying, so a failed search never leaves matches from a
        ' previous search on show.
        Chk_Containing.Items.Clear()
        ' When Rb_All_Ledgers is not checked, only the progress bar is ended and the list stays
        ' empty.
        If Rb_All_Ledgers.Checked Then
            Dim objConnection As Object = Nothing
            Dim TmpSheet As Object = Nothing

            Try


                Dim SearchString As String = Nothing
                Dim ReportName As String = Nothing
                Dim ItemString As String = Nothing

                SearchString = "$Name as [Name]"

                ItemString = "ListofAllLedgers"
                ContainsLedger = Trim(Txt_Containing.Text)




                Dim QT As Microsoft.Office.Interop.Excel.QueryTable

                Dim objRecordset As Object = Nothing
                Dim connect As Integer = 1
                Try

                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the running Excel.
                    If IntPtr.Size = 4 Then
                        objConnection = CreateObject("ADODB.Connection")
                        objConnection.Open("DSN=TallyODBC_9000;")

                    ElseIf IntPtr.Size = 8 Then
                        objConnection = CreateObject("ADODB.Connection")
                        objConnection.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception


                    ' Any failure to open the DSN is reported as Tally not being open.
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                Try
                    objRecordset = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is a client-side cursor. In the Open call below, 1 and 3
                    ' select a keyset cursor with optimistic locking.
                    objRecordset.CursorLocation = 3
                    ' Single quotes are doubled so the text stays inside the literal; for example,
                    ' O'Neil becomes 'O''Neil'.
                    objRecordset.Open("Select " & SearchString & " from " & ItemString & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And ($Parent Contains 'Bank' Or $Parent Contains 'Cash')", objConnection, 1, 3)
                    Try

                        GlobalVariable1.HttpReplace()

                    Catch ex1 As Exception
                    End Try

                Catch ex As Exception

                    objConnection.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                Try

                    GlobalVariable1.HttpReplace()

                Catch ex As Exception
                End Try



                ' The added sheet becomes the active sheet. If the rename fails, for example
                ' because a sheet with that name already exists, the error is ignored.
                TmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' The later delete goes through the reference kept when the sheet was added.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
                Catch ex As Exception
                End Try

                ' ActiveSheet.index still points at the temporary sheet, so the query lands at its
                ' A1.
                QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


                cDs = New DataSet
                ' Refresh writes the header row and then one row per matching ledger, downward
                ' from A1.
                QT.Refresh()
                objConnection.Close()
                objConnection = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ' Strips "$" from the header cells in row 1 before the header is overwritten
                    ' with "Name".
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    SearchString = "$Name as [Name]"

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                    ' Selects from A2 down to the end of the contiguous data, and the copy puts
                    ' those cells on the clipboard as newline-separated text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim str As String = Clipboard.GetText
                    Try
                        ' Quotes are removed and the text is trimmed, which also drops the
                        ' trailing newline that the copy adds.
                        str = str.Replace("""", "").Trim()


                    Catch exHeader As Exception

                    End Try

                    Dim words = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Try
                        ' Empty clipboard text means no ledger matched.
                        If str = Nothing Then
                            EndProgressBar()
                            MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        Else

                            ' Duplicates and empty entries are skipped; for example, "HDFC Bank"
                            ' on two rows gives a single checklist item.
                            For Each rcolumn In words
                                If Chk_Containing.Items.Contains(rcolumn) Then
                                ElseIf rcolumn = Nothing Then
                                Else
                                    Chk_Containing.Items.Add(rcolumn)
                                End If
                            Next

                        End If

                    Catch ex As Exception

                    End Try


                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The sheet is selected and then deleted with alerts off, so Excel shows no
                    ' delete confirmation.
                    TmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                ' State 0 means the connection is closed, so Close is called only on an open
                ' connection.
                If objConnection IsNot Nothing AndAlso objConnection.State <> 0 Then objConnection.Close()
                GlobalVariable1.EndProgressBar()
                ' Removes the temporary sheet when the failure came after it was added.
                If TmpSheet IsNot Nothing Then TmpSheet.Delete()
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Try
        Else
            EndProgressBar()
        End If


        ' Restores Excel settings for every path that reaches the end, including the outer Catch,
        ' which does not restore them itself.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
