' Looks up the names of the ledgers whose parent is the group chosen in Cbo_Group. It queries an
' ODBC data source through late-bound ADO, lands the rows on a temporary worksheet with an Excel
' QueryTable, and reads column A back as text through the clipboard. Both methods follow the same
' order: turn off screen updating and alerts, open the connection and recordset, add and fill the
' sheet, rewrite the headings, copy and split the names, then delete the sheet and restore Excel's
' settings. A failed connection or query shows a message and returns before any sheet is added.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears CboValue8 and refills it with one item per ledger name returned for the group in
    ''' Cbo_Group. With no selection in Cbo_Group, SelectedItem.ToString throws, and the outer Catch
    ''' only ends the progress bar.
    ''' </summary>
    Private Sub LoadGroupName8()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        CboValue8.Items.Clear()
        Try
            Dim ListofFields As String = Nothing
            Dim Condition As String = Nothing
            Dim ListofTables As String = Nothing

            ListofFields = "$Name as [Name],$Parent as [Parent]"
            ' For a selected group "Bank Accounts", the statement sent later reads "Select $Name
            ' as [Name],$Parent as [Parent] from  ListofAllLedgers where $Parent =Bank Accounts".
            ' The trailing empty string adds nothing.
            Condition = "$Parent =" & Cbo_Group.SelectedItem.ToString & ""
            ListofTables = "ListofAllLedgers"
            STartProgressBar()

            Dim xlconn As Excel.QueryTable
            Dim connection As Object = Nothing
            Dim rs As Object = Nothing
            Dim recordsAffected As Integer
            Try
                ' The DSN is chosen by process bitness because ODBC DSNs are registered separately
                ' for 32-bit and 64-bit processes. IntPtr.Size is 4 or 8.
                If IntPtr.Size = 4 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            recordsAffected = 1
            Try

                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3 '       ////adUseClient = 3

                ' The positional arguments are CursorType 1 (adOpenKeyset) and LockType 3
                ' (adLockOptimistic).
                rs.Open("Select " & ListofFields & " from  " & ListofTables & " where " & Condition & "", connection, 1, 3)

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' Sheets.Add makes the new sheet active, and every ActiveSheet, Cells and Selection
            ' call below works on it.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet named Ledger already exists. The error is ignored and
                ' the default name stays.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try
            ' The QueryTable uses the open recordset as its source and writes the field names into
            ' row 1 with one record per row below, starting at A1.
            xlconn = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh has to run while the connection is still open, so Close comes after it.
            xlconn.Refresh()
            connection.Close()
            connection = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Extends the selection from A1 to the last filled heading cell, so the Replace
                ' that follows strips "$" only from the headings.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ListofFields = "$Name as [Name],$Parent as [Parent]"
                ' Row 1 is overwritten so the headings read Name and Parent whatever the driver
                ' returned.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                ' End(xlDown) from A2 stops above the first blank cell. If A3 is blank, it runs to
                ' the last row of the sheet, and the copied text is one name followed by empty
                ' lines.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Copy()

                ' Reads the copy just made, which replaces anything the user had on the clipboard.
                Dim strToPaste As String = Clipboard.GetText()
                Try
                    ' Trim removes the line break after the last cell. For example,
                    ' "A\r\nB\r\nC\r\n" becomes "A\r\nB\r\nC" and splits into three items.
                    strToPaste = strToPaste.Replace("""", "").Trim()
                Catch ex As Exception

                End Try
                Dim array__1() As String
                ' StringSplitOptions.None keeps empty entries, so a blank line inside the text
                ' becomes an empty item.
                array__1 = strToPaste.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                ' In Visual Basic, a string equals Nothing when it is "", which is the case when
                ' only blank cells were copied.
                If strToPaste = Nothing Then
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                    Exit Sub
                End If
                Dim line As String
                ' Items are added in sheet order, which is the order the recordset returned.
                For Each line In array__1

                    CboValue8.Items.Add(line)
                Next

                ' With DisplayAlerts off, the temporary sheet is deleted without a confirmation
                ' prompt.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' Covers failures in the heading, copy and split stage. The settings are restored
                ' here, and the temporary sheet is left in the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Runs the same ledger query, sheet import, heading clean-up and clipboard split as
    ''' LoadGroupName8 for the group selected in Cbo_Group. It shows the same messages on a failed
    ''' connection or an empty group.
    ''' </summary>
    Private Sub LoadGroupName9()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim ListofFields As String = Nothing
            Dim Condition As String = Nothing
            Dim ListofTables As String = Nothing

            ListofFields = "$Name as [Name],$Parent as [Parent]"
            ' Cbo_Group must have a selection. Otherwise the outer Catch ends the progress bar
            ' with no message.
            Condition = "$Parent =" & Cbo_Group.SelectedItem.ToString & ""
            ListofTables = "ListofAllLedgers"
            STartProgressBar()

            Dim xlconn As Excel.QueryTable
            Dim connection As Object = Nothing
            Dim rs As Object = Nothing
            Dim recordsAffected As Integer
            Try
                If IntPtr.Size = 4 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            recordsAffected = 1
            Try

                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3 '       ////adUseClient = 3

                ' Same statement and cursor settings as in LoadGroupName8.
                rs.Open("Select " & ListofFields & " from  " & ListofTables & " where " & Condition & "", connection, 1, 3)

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' The added sheet becomes active, and the ActiveSheet references below resolve to it.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try
            xlconn = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Rows are pulled before the connection is closed.
            xlconn.Refresh()
            connection.Close()
            connection = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ListofFields = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Copy()

                ' The clipboard now holds the copied names, replacing the user's content.
                Dim strToPaste As String = Clipboard.GetText()
                Try
                    strToPaste = strToPaste.Replace("""", "").Trim()
                Catch ex As Exception

                End Try
                Dim array__1() As String
                array__1 = strToPaste.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                ' An empty group stops here with a message, before the sheet is deleted.
                If strToPaste = Nothing Then
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                    Exit Sub
                End If
                Dim line As String
                For Each line In array__1
                Next

                ' Deletes the temporary sheet silently because DisplayAlerts is still off.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete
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
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
