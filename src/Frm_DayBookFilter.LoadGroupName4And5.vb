' Fills the CboValue4 and CboValue5 drop-downs with the names of the ledgers whose parent is the
' group chosen in Cbo_Group. Each method opens an ADODB connection through an ODBC DSN picked by
' process bitness and runs a select on ListofAllLedgers. It lands the recordset on a temporary
' worksheet through a QueryTable, copies the name column to the clipboard, splits that text into
' combo items, and then deletes the sheet. Screen updating and alerts are switched off on entry
' and switched back on at the end. The progress bar is started before the connection is opened.
' The two methods run the same steps and differ only in the combo box they fill.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports WINCER_TAB
Imports System.Net.Mail
Imports System.Management

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    Private Sub LoadGroupName4()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Cleared first so names from a previously chosen group do not remain; when a later step
        ' fails, the list stays empty or partly filled.
        CboValue4.Items.Clear()

        Try
            Dim GetReportField As String = Nothing
            Dim GetReportCriteria As String = Nothing
            Dim TallyObject As String = Nothing
            GetReportField = "$Name as [Name],$Parent as [Parent]"
            ' The selected group's text goes straight after "$Parent =", so a group "Cash-in-Hand"
            ' gives "$Parent =Cash-in-Hand". If nothing is selected, SelectedItem is Nothing and
            ' the outer Catch ends the call.
            GetReportCriteria = "$Parent =" & Cbo_Group.SelectedItem.ToString() & ""
            TallyObject = "ListofAllLedgers"

            ' --- START PROGRESS BAR ---
            STartProgressBar()

            Dim QTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim TallyCon = Nothing
            Dim TallyRs = Nothing
            Dim Reccount As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the process.
                If IntPtr.Size = 4 Then
                    TallyCon = CreateObject("ADODB.Connection")
                    TallyCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    TallyCon = CreateObject("ADODB.Connection")
                    TallyCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any error while opening is reported as Tally not being open, and the method
                ' leaves before a worksheet is created.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Reccount = 1

            Try
                TallyRs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the 1, 3 passed to Open are adOpenKeyset and
                ' adLockOptimistic.
                TallyRs.CursorLocation = 3
                TallyRs.Open("Select " & GetReportField & " from  " & TallyObject & " where " & GetReportCriteria & "" & "", TallyCon, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' --- INSERT QUERY DATA INTO WORKSHEET ---
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Sheets.Add makes the new sheet active, which is why every later ActiveSheet and
            ' Cells reference points at it. Renaming fails if a sheet called "Ledger" already
            ' exists; that error is swallowed and the default name kept.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try

            ' The QueryTable is anchored at A1 of the active sheet; Refresh writes the field names
            ' in row 1 and one ledger per row below.
            QTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=TallyRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            QTable.Refresh()

            ' The data is already on the sheet after Refresh, so the connection is no longer
            ' needed for the remaining steps.
            TallyCon.Close()
            TallyCon = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects row 1 from A1 rightward to the last contiguous filled cell, so the "$"
                ' removal touches only the header cells.
                Dim startCell As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))

                startCell.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                GetReportField = "$Name as [Name],$Parent as [Parent]"
                ' The headers are overwritten with fixed names, which makes the result independent
                ' of what the "$" replacement produced.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' End(xlDown) from A2 extends to the last contiguous name in column A. With no
                ' data rows it runs to the bottom of the sheet, the copied text is only line
                ' breaks, and Trim reduces it to "".
                Dim startCell1 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown))

                startCell1.Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Dim clipText As String = Clipboard.GetText()
                Try
                    ' Trim also drops the line break Excel appends to copied text, so
                    ' "Cash\r\nBank\r\n" becomes "Cash\r\nBank" and yields two items with no blank
                    ' last entry.
                    clipText = clipText.Replace(Chr(34), "").Trim
                Catch ex As Exception

                End Try

                Dim lines As String() = clipText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' In Visual Basic an empty string compares equal to Nothing, so this catches the
                ' case where the group has no ledgers.
                If (clipText = Nothing) Then
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                    Exit Sub
                End If
                For Each line As String In lines
                    CboValue4.Items.Add(line)
                Next

                ' The temporary sheet is deleted. DisplayAlerts is off, so Excel does not ask for
                ' confirmation.
                TempSheet.Select()
                ' After TempSheet.Select the only selected sheet is the temporary one, so only it
                ' is deleted; DisplayAlerts being off suppresses Excel's confirmation.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' An Excel or clipboard failure here ends the progress bar and restores the
                ' settings, but leaves the temporary sheet and any items already added.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' When the inner Catch has run, EndProgressBar is called a second time here.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' Repeats the restore so the outer Catch path also leaves Excel updating the screen and
        ' showing alerts.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Same sequence as LoadGroupName4 with CboValue5 as the target, so a change to the query, the
    ''' sheet handling or the clipboard parsing in one needs the same change in the other.
    ''' </summary>
    Private Sub LoadGroupName5()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        CboValue5.Items.Clear()

        Try
            Dim GetReportField As String = Nothing
            Dim GetReportCriteria As String = Nothing
            Dim TallyObject As String = Nothing
            GetReportField = "$Name as [Name],$Parent as [Parent]"
            GetReportCriteria = "$Parent =" & Cbo_Group.SelectedItem.ToString() & ""
            TallyObject = "ListofAllLedgers"

            ' --- START PROGRESS BAR ---
            STartProgressBar()

            Dim QTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim TallyCon = Nothing
            Dim TallyRs = Nothing
            Dim Reccount As Integer
            Try
                ' The DSN is chosen by the bitness of the running process, as in LoadGroupName4.
                If IntPtr.Size = 4 Then
                    TallyCon = CreateObject("ADODB.Connection")
                    TallyCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    TallyCon = CreateObject("ADODB.Connection")
                    TallyCon.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Reccount = 1

            Try
                TallyRs = CreateObject("ADODB.Recordset")
                TallyRs.CursorLocation = 3
                ' The query text is built from the same field list, object and criteria as in
                ' LoadGroupName4, with the group text inserted unquoted.
                TallyRs.Open("Select " & GetReportField & " from  " & TallyObject & " where " & GetReportCriteria & "" & "", TallyCon, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' --- INSERT QUERY DATA INTO WORKSHEET ---
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' A clash with an existing "Ledger" sheet is ignored, and the sheet keeps Excel's
                ' default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try

            QTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=TallyRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            QTable.Refresh()

            TallyCon.Close()
            TallyCon = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Dim startCell As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))

                startCell.Select()
                ' Only the header row is affected, because the selection is limited to row 1 of
                ' the filled columns.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                GetReportField = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Column A from A2 down holds the ledger names, and column B holds the parent
                ' group.
                Dim startCell1 As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown))

                startCell1.Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Dim clipText As String = Clipboard.GetText()
                Try
                    clipText = clipText.Replace(Chr(34), "").Trim
                Catch ex As Exception

                End Try

                Dim lines As String() = clipText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' An empty result means no ledgers sit under the chosen group, and the method
                ' leaves after ending the progress bar.
                If (clipText = Nothing) Then
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                    Exit Sub
                End If
                For Each line As String In lines
                    CboValue5.Items.Add(line)
                Next

                TempSheet.Select()
                ' Deletes the temporary sheet, which is the current selection at this point.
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
        End Try
        ' Final restore for the path where the outer Catch was taken.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
