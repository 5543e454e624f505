' Fills the second and third value combo boxes with the ledgers whose parent is the group chosen
' in Cbo_Group, reading them from Tally through an ODBC DSN. Each method opens an ADO connection
' and runs a parameterised select against ListofAllLedgers. It pours the recordset into a new
' worksheet through an Excel QueryTable, copies the Name column to the clipboard, splits that text
' into combo items and then deletes the sheet. The two methods run the same steps and differ only
' in which combo box they clear and fill. Excel screen updating and alerts are off during the run
' and are switched back on when a method reaches its end.
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

    Private Sub LoadGroupName2()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing first means a load that fails part way leaves the list empty instead of holding
        ' ledgers from a previously chosen group.
        Me.CboValue2.Items.Clear()
        Try
            Dim strFields2 As String = Nothing  ' Or String.Empty
            Dim strFilter2 As String = Nothing  ' Or String.Empty
            Dim strTable As String = Nothing    ' Or String.Empty
            ' A group must already be selected; with no selection SelectedItem is Nothing,
            ' ToString throws, and the outer Catch ends the progress bar.
            Dim strParent As String = Me.Cbo_Group.SelectedItem.ToString

            ' variables need to be update
            strFields2 = "$Name as [Name],$Parent as [Parent]"
            'These variables are fine and do not need to be changed unless the report in Tally was changed or items were hidden.
            strFilter2 = "$Parent = ?"
            strTable = "ListofAllLedgers"

            STartProgressBar()

            Dim qt As Excel.QueryTable
            Dim objADOCnn = Nothing
            Dim objADORs = Nothing
            ' Open connection to ADO
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the host Excel's bitness is used; for any other size no connection is opened.
                If IntPtr.Size = 4 Then 'run 32 bit code
                    objADOCnn = CreateObject("ADODB.Connection")
                    objADOCnn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then 'run 64 bit code
                    objADOCnn = CreateObject("ADODB.Connection")
                    objADOCnn.Open("DSN=TallyODBC64_9000;") 'with [SERVER] & [PORT] Dont work
                End If
            Catch ex As Exception
                ' Any failure to open the DSN is reported to the user as Tally not being open.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim rowscopied As Integer = 1
            ' Run ODBC query using ADO
            Try
                objADORs = CreateObject("ADODB.Recordset")
                ' ADO's value 3 asks for a client-side cursor.
                objADORs.CursorLocation = 3
                Dim objADOCmd = CreateObject("ADODB.Command")
                objADOCmd.ActiveConnection = objADOCnn
                ' The resulting text is "Select $Name as [Name],$Parent as [Parent] from
                ' ListofAllLedgers where $Parent = ?", and the ? is filled from the parameter
                ' below, so the group name is never joined into the SQL.
                objADOCmd.CommandText = "Select " & strFields2 & " from  " & strTable & " where " & strFilter2
                ' Type 200 is ADO's varchar and direction 1 is input; Math.Max keeps the declared
                ' size at least 1, so "Sundry Debtors" gives 14 and an empty name gives 1.
                objADOCmd.Parameters.Append(objADOCmd.CreateParameter("Parent", 200, 1, Math.Max(1, strParent.Length), strParent))
                objADORs.Open(objADOCmd, Type.Missing, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' Sheets.Add makes the new sheet active, so every ActiveSheet below refers to it;
            ' TempSheet is kept so the same sheet can be reselected and deleted later.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Rename Sheet
            Try
                ' The rename fails if the workbook already has a sheet called Ledger; that error
                ' is ignored and the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try
            ' The QueryTable writes the recordset starting at A1, with a header row first and then
            ' one row per ledger.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objADORs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh is what actually pulls the rows, so it has to run while the connection is
            ' still open.
            qt.Refresh()

            ' Close connection
            objADOCnn.Close()
            objADOCnn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This selects the header row from A1 to its last filled cell, and the next line
                ' strips "$" from those headers before A1 and B1 are set explicitly.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                strFields2 = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                ' The selection runs from A2 down to the last contiguous filled cell in column A
                ' only, so each copied row is one ledger name.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim newLine = Clipboard.GetText

                Try
                    ' Trim removes the line break after the last row, so Split does not add an
                    ' empty final item.
                    newLine = newLine.Replace("""", "").Trim
                Catch ex As Exception
                End Try
                Dim lines() As String = newLine.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' Visual Basic's = treats Nothing as an empty string, so this is true when the
                ' copied text is empty, meaning the group has no ledgers.
                If newLine = Nothing Then
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                    Exit Sub
                End If
                For Each aString As String In lines
                    CboValue2.Items.Add(aString)
                Next
                ' Reselecting the temp sheet makes it the only item in SelectedSheets; because
                ' alerts are off, the delete does not ask for confirmation.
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
        ' These lines are reached after a normal run or after the outer Catch, and they restore
        ' Excel's display settings.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Runs the same steps as LoadGroupName2 but fills CboValue3, so any change to the query, DSN
    ''' names or sheet handling in one method needs the same change in the other.
    ''' </summary>
    Private Sub LoadGroupName3()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Me.CboValue3.Items.Clear()
        Try
            Dim strFields2 As String = Nothing  ' Or String.Empty
            Dim strFilter2 As String = Nothing  ' Or String.Empty
            Dim strTable As String = Nothing    ' Or String.Empty
            Dim strParent As String = Me.Cbo_Group.SelectedItem.ToString

            ' variables need to be update
            strFields2 = "$Name as [Name],$Parent as [Parent]"
            'These variables are fine and do not need to be changed unless the report in Tally was changed or items were hidden.
            strFilter2 = "$Parent = ?"
            strTable = "ListofAllLedgers"

            STartProgressBar()

            Dim qt As Excel.QueryTable
            Dim objADOCnn = Nothing
            Dim objADORs = Nothing
            ' Open connection to ADO
            Try
                ' The process bitness picks between the 32-bit and 64-bit DSN names, exactly as in
                ' LoadGroupName2.
                If IntPtr.Size = 4 Then 'run 32 bit code
                    objADOCnn = CreateObject("ADODB.Connection")
                    objADOCnn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then 'run 64 bit code
                    objADOCnn = CreateObject("ADODB.Connection")
                    objADOCnn.Open("DSN=TallyODBC64_9000;") 'with [SERVER] & [PORT] Dont work
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim rowscopied As Integer = 1
            ' Run ODBC query using ADO
            Try
                objADORs = CreateObject("ADODB.Recordset")
                objADORs.CursorLocation = 3
                Dim objADOCmd = CreateObject("ADODB.Command")
                objADOCmd.ActiveConnection = objADOCnn
                objADOCmd.CommandText = "Select " & strFields2 & " from  " & strTable & " where " & strFilter2
                ' The group name is bound as a varchar input parameter with a size of at least 1,
                ' so an empty selection still gives a valid size.
                objADOCmd.Parameters.Append(objADOCmd.CreateParameter("Parent", 200, 1, Math.Max(1, strParent.Length), strParent))
                objADORs.Open(objADOCmd, Type.Missing, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Rename Sheet
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objADORs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' The rows are fetched here, before the connection is closed just below.
            qt.Refresh()

            ' Close connection
            objADOCnn.Close()
            objADOCnn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                strFields2 = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                ' Only column A from row 2 downward is copied, so the clipboard text holds ledger
                ' names alone without the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.Selection.Copy()

                Dim newLine = Clipboard.GetText

                Try
                    newLine = newLine.Replace("""", "").Trim
                Catch ex As Exception
                End Try
                Dim lines() As String = newLine.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' An empty string counts as equal to Nothing here, so a group without ledgers
                ' shows the message instead of adding one blank item.
                If newLine = Nothing Then
                    MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndProgressBar()
                    Exit Sub
                End If
                For Each aString As String In lines
                    CboValue3.Items.Add(aString)
                Next
                ' The temp sheet must be the selected sheet because the delete acts on the
                ' window's selected sheets.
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
        ' Excel's screen updating and alerts are turned back on after both the success path and
        ' the outer Catch.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
