' Fills the CboValue6 and CboValue7 drop-downs with the names of ledgers whose parent is the group
' chosen in Cbo_Group. It queries Tally over ODBC through late-bound ADODB objects, lands the
' recordset on a temporary worksheet with an Excel QueryTable, then reads column A back as text
' through the clipboard. The two methods differ only in which combo box they fill. Each one
' brackets its work with STartProgressBar/EndProgressBar and with ScreenUpdating and DisplayAlerts
' switched off. Each also replaces GlobalVariable1.cDs, overwrites the clipboard, and adds a sheet
' to the active workbook.
Imports System.Resources
Imports System.Drawing
Imports System.Diagnostics
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.Devices
Imports System.Data.OleDb
Imports WinCERPF.FileMethods
Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds CboValue6 from the ledgers under the group currently selected in Cbo_Group.
    ''' </summary>
    Private Sub LoadGroupName6()
        ' Redraw and alerts are off so the sheet add, the header replace and the sheet delete
        ' below run without flicker or confirmation prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing first means a repeated call replaces the list instead of appending duplicate
        ' names.
        CboValue6.Items.Clear()
        Try
            Dim Collection As String = Nothing
            Dim SearchCriteria As String = Nothing
            Dim CollectionName As String = Nothing
            Collection = "$Name as [Name],$Parent as [Parent]"
            ' The group text is appended as is, so selecting Sundry Debtors gives "$Parent =Sundry
            ' Debtors". With nothing selected, SelectedItem is Nothing and ToString throws. The
            ' outer handler then only ends the progress bar, and the list stays empty.
            SearchCriteria = "$Parent =" & Cbo_Group.SelectedItem.ToString & ""
            CollectionName = "ListofAllLedgers"
            GlobalVariable1.STartProgressBar()
            Dim qt As Excel.QueryTable
            Dim AdoCN As Object = Nothing
            Dim AdoRS As Object = Nothing
            Dim fieldNo As Integer
            ' Connect to a specific company 

            If (IntPtr.Size = 4) Then  '32-bit process check
                ' A 4-byte pointer means a 32-bit process, which needs the 32-bit DSN. Any failure
                ' to open is reported as Tally not running, and the method returns.
                Try
                    AdoCN = CreateObject("ADODB.Connection")
                    AdoCN.Open("DSN=TallyODBC_9000;")

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            ElseIf (IntPtr.Size = 8) Then   '64-bit process check
                ' An 8-byte pointer means a 64-bit process, so the 64-bit DSN is used. For any
                ' other size AdoCN stays Nothing, and the Open below fails into its handler.
                Try
                    AdoCN = CreateObject("ADODB.Connection")
                    AdoCN.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            End If
            ' Build the SQL String
            fieldNo = 1
            ' A failed query is reported with the same Tally message as a failed connection.
            Try
                AdoRS = CreateObject("ADODB.Recordset")

                'Use server cursors to avoid memory overflow on large extracts
                AdoRS.CursorLocation = 3 'Use Server cursor to avoid memory overflow.

                ' The text sent is "Select $Name as [Name],$Parent as [Parent]  from
                ' ListofAllLedgers where $Parent =<group>". The 1 and 3 are the ADO keyset cursor
                ' and optimistic lock constants.
                AdoRS.Open("Select " & Collection & " " & " from  " & CollectionName & " where " & SearchCriteria & "", AdoCN, 1, 3)

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' Sheets.Add makes the new sheet active, so every ActiveSheet reference below points
            ' at it. Renaming fails if a "Ledger" sheet already exists; the error is swallowed and
            ' Excel's default name is kept.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try
            'Import the recordset data into the Spreadsheet
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=AdoRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' Discards whatever DataSet was held in cDs; nothing in this method reads it.
            GlobalVariable1.cDs = New System.Data.DataSet
            ' Refresh copies the recordset rows to A1 downward, with field names in row 1. The
            ' connection is closed only after this, because the QueryTable reads through it.
            qt.Refresh()
            AdoCN.Close()
            AdoCN = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips the $ prefix from the header cells between A1 and the last filled cell to
                ' its right.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                  SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                  ReplaceFormat:=False)
                Collection = "$Name as [Name],$Parent as [Parent]"
                ' The headers are then set to fixed names regardless of what the replace left.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                ' Selects from A2 down to the last contiguous filled cell, which is the Name
                ' column of the data rows, and copies it as text.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim tt As String = Clipboard.GetText()
                Try
                    ' Excel wraps some cell text in quotes when copying, so all double quotes are
                    ' removed. Trim drops the final newline, so "Alpha\r\nBeta\r\n" becomes
                    ' "Alpha\r\nBeta" and splits into two names with no empty last entry.
                    tt = tt.Replace("""", "").Trim() 'Replace the " in the data
                Catch ex As Exception

                End Try
                Dim cGroup As String() = tt.Split(New String() {Environment.NewLine}, StringSplitOptions.None)  'Split the data line by line
                ' In VB an empty string compares equal to Nothing, so an empty copy is treated as
                ' a group with no ledgers.
                If tt = Nothing Then
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                Else
                    For Each gplist As String In cGroup
                        CboValue6.Items.Add(gplist)
                    Next
                    ' Selecting only the temporary sheet makes SelectedSheets.Delete remove just
                    ' that sheet. DisplayAlerts is still off, so no confirmation appears.
                    TempSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End If

            Catch ex As Exception
                ' An error in the read-back stage leaves CboValue6 with whatever was added before
                ' the failure.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Rebuilds CboValue7 in the same way LoadGroupName6 rebuilds CboValue6, from the group
    ''' selected in Cbo_Group.
    ''' </summary>
    Private Sub LoadGroupName7()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        CboValue7.Items.Clear()
        Try
            Dim Collection As String = Nothing
            Dim SearchCriteria As String = Nothing
            Dim CollectionName As String = Nothing
            Collection = "$Name as [Name],$Parent as [Parent]"
            ' The filter is again built from the raw Cbo_Group text, so both combo boxes list
            ' ledgers of the same group.
            SearchCriteria = "$Parent =" & Cbo_Group.SelectedItem.ToString & ""
            CollectionName = "ListofAllLedgers"
            GlobalVariable1.STartProgressBar()

            Dim qt As Excel.QueryTable
            Dim AdoCN As Object = Nothing
            Dim AdoRS As Object = Nothing
            Dim fieldNo As Integer
            ' Connect to a specific company 

            If (IntPtr.Size = 4) Then  '32-bit process check
                Try
                    AdoCN = CreateObject("ADODB.Connection")
                    AdoCN.Open("DSN=TallyODBC_9000;")

                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            ElseIf (IntPtr.Size = 8) Then   '64-bit process check
                Try
                    AdoCN = CreateObject("ADODB.Connection")
                    ' On a 64-bit process the connection uses the 64-bit DSN.
                    AdoCN.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            End If

            ' Build the SQL String
            fieldNo = 1
            Try
                AdoRS = CreateObject("ADODB.Recordset")

                'Use server cursors to avoid memory overflow on large extracts
                AdoRS.CursorLocation = 3 'Use Server cursor to avoid memory overflow.

                ' The query is the same Name/Parent selection from ListofAllLedgers as in
                ' LoadGroupName6.
                AdoRS.Open("Select " & Collection & " " & " from  " & CollectionName & " where " & SearchCriteria & "", AdoCN, 1, 3)

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' The temporary sheet receives the query output. It is removed again only when ledger
            ' names were found.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception

            End Try
            'Import the recordset data into the Spreadsheet
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=AdoRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New System.Data.DataSet
            ' The rows are pulled onto the sheet before the connection is closed.
            qt.Refresh()
            AdoCN.Close()
            AdoCN = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                  SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                  ReplaceFormat:=False)
                Collection = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()

                ' The copied column comes back as newline-separated text, one ledger name per
                ' line.
                Dim tt As String = Clipboard.GetText()
                Try
                    tt = tt.Replace("""", "").Trim() 'Replace the " in the data
                Catch ex As Exception

                End Try
                Dim cGroup As String() = tt.Split(New String() {Environment.NewLine}, StringSplitOptions.None)  'Split the data line by line
                ' An empty result shows the message and returns before the temporary sheet is
                ' deleted.
                If tt = Nothing Then
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GlobalVariable1.EndProgressBar()
                    Exit Sub
                Else
                    For Each gplist As String In cGroup
                        CboValue7.Items.Add(gplist)
                    Next
                    TempSheet.Select()
                    ' Deletes the temporary sheet once its names have been copied into CboValue7.
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End If

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        ' Reached after both success and handled errors inside the outer Try, turning redraw and
        ' alerts back on for the user.
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
