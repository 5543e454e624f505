' Finds Tally ledgers whose name contains the text typed by the user, optionally limited to one
' primary group, and lists them in the checklist. The search opens an ODBC connection through
' ADODB, with the DSN chosen by process bitness, and runs the query into a recordset. The
' recordset is dropped onto a temporary worksheet through a QueryTable, and the "$" is stripped
' from the header. The names below the header are then copied to the clipboard and split into
' lines for the list, and the temporary sheet is deleted. Selecting the "containing" radio button
' resets the search box and the list, and hides the other groups.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports Microsoft.Office.Tools.Excel
Imports Newtonsoft.Json
Imports System.Web
Partial Public Class Frm_SpecificLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Btn_LoadLedger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_LoadLedger.Click
        ' Screen updating and alerts stay off while the temporary sheet is created, filled and
        ' deleted; each error branch below turns them back on before it returns.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Input made only of spaces counts as empty, so no query is sent.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            STartProgressBar()
        ' The list is cleared before querying, so a failed lookup leaves it empty instead of
        ' showing the previous results.
        Chk_Containing.Items.Clear()
        Dim tempSheet As Object = Nothing
        Dim command As Object = Nothing
        Try
            Dim Contains As String = Nothing
            Dim ContainsAs As String = Nothing

            Dim ContainsTables As String = Nothing
            ' The $-prefixed field is aliased to [Name]; a "$" can still reach the sheet header,
            ' which is why it is replaced after the refresh.
            Contains = "$Name as [Name]"

            ContainsTables = "ListofAllLedgers"

            ' ContainsLedger is assigned without a local declaration, so it is a class-level field
            ' that keeps the last search text for other members of the form.
            ContainsLedger = Trim(Txt_Containing.Text)

            Dim queryTable As Excel.QueryTable
            Dim recordSet As Object = Nothing
            'Open connection to Tally
            If IntPtr.Size = 4 Then
                'For 32bit Tally
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matching the Office process is used; an open failure is reported as Tally
                    ' not running, and the handler returns.
                    command = CreateObject("ADODB.Connection") : command.Open("DSN=TallyODBC_9000;") 'ODBC 32-bit
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try

            ElseIf IntPtr.Size = 8 Then
                'for 64bit Tally
                Try
                    command = CreateObject("ADODB.Connection") : command.Open("DSN=TallyODBC64_9000;") 'ODBC 64-bit
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
            End If

            'Setup Query Results Table
            Dim Condition As Integer = 1
            Try
                recordSet = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor; the Open calls below pass 1 (keyset cursor) and
                ' 3 (optimistic locking).
                recordSet.CursorLocation = 3

                ' The group "All" yields the same query as no filter; any other group adds an
                ' equality test on $_PrimaryGroup.
                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroupList As String = Nothing
                    ' With no group selected, SelectedItem is Nothing and ToString throws, so the
                    ' catch below shows the same Tally message as a query failure.
                    PrimaryGroupList = Cb_PrimaryGroupList.SelectedItem.ToString
                    If PrimaryGroupList = "All" Then
                        ' Single quotes are doubled so the text stays one literal, e.g. Bank's
                        ' becomes 'Bank''s'.
                        recordSet.Open("Select " & Contains & " from  " & ContainsTables & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'", command, 1, 3)
                    Else
                        recordSet.Open("Select " & Contains & " From " & ContainsTables & " Where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And $_PrimaryGroup = '" & PrimaryGroupList.Replace("'", "''") & "'", command, 1, 3)
                    End If

                Else
                    recordSet.Open("Select " & Contains & " from  " & ContainsTables & " where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'", command, 1, 3)
                End If


                Try
                    ' Any exception from HttpReplace is swallowed, so it cannot stop the load.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query still closes the connection, best effort, before returning.
                EndProgressBar()
                If command IsNot Nothing Then
                    Try
                        command.close()
                    Catch
                    End Try
                End If
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, which the ActiveSheet references below rely
            ' on.
            tempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel rejects a duplicate sheet name, so if "ContainsLedger" already exists the
                ' error is ignored and the default name is kept.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ContainsLedger"
            Catch ex As Exception

            End Try

            ' The QueryTable is anchored at A1, so the header goes in row 1 and the ledger names
            ' start in row 2.
            queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(recordSet, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' Execute query
            cDs = New DataSet()
            ' Refresh reads the recordset through the open connection, so the connection is closed
            ' only afterwards.
            queryTable.Refresh()

            command.close()

            command = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                       SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                       MatchCase:=False, SearchFormat:=False, _
                       ReplaceFormat:=False)


                Contains = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' The selection runs from A2 down to the last cell before the first blank, which
                ' holds the returned names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim box1 As String
                ' The clipboard holds one copied cell per line; quotes are removed, and Trim drops
                ' the trailing newline, so "Cash\r\nBank A\r\n" becomes two items rather than
                ' three.
                box1 = System.Windows.Forms.Clipboard.GetText
                Try
                    box1 = box1.Replace("""", "").Trim
                Catch ex As Exception
                End Try
                Dim lines() As String = box1.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None)

                Try
                    ' In VB a String compared with Nothing is also equal when it is "", so an
                    ' empty copy shows "not found".
                    If box1 = Nothing Then
                        EndProgressBar()
                        MessageBox.Show("Ledgername not found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else


                        For Each lineline As String In lines
                            Chk_Containing.Items.Add(lineline)
                        Next
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The delete goes through the selected sheets, and DisplayAlerts is set off again
                ' first so Excel's delete confirmation does not appear.
                tempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                tempSheet = Nothing

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                EndProgressBar()
                ' If filling the list fails, the temporary sheet is removed so it does not stay in
                ' the user's workbook.
                If tempSheet IsNot Nothing Then
                    Try
                        tempSheet.Delete()
                    Catch
                    End Try
                End If
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Ledger list could not be loaded.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            ' State 1 means open, so only an open connection is closed here.
            If command IsNot Nothing AndAlso command.State = 1 Then command.close()
            If tempSheet IsNot Nothing Then
                Try
                    tempSheet.Delete()
                Catch
                End Try
            End If
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Ledger list could not be loaded.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If

    End Sub

    Private Sub Rb_Containing_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Containing.CheckedChanged
        ' CheckedChanged also fires when the button is cleared, so the reset runs only when it
        ' becomes checked.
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
