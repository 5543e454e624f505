' Fills the ledger checklist with the ledgers whose parent is the group chosen in the combo box
' and whose current-year or opening balance is above zero. It opens an ADODB connection to an ODBC
' data source and queries a recordset. A QueryTable writes the recordset onto a temporary
' worksheet. The Name column is then copied through the clipboard and split into lines, and each
' line becomes one checklist item. Screen updating and alerts are turned off while Excel is driven
' and turned back on before returning on each path shown, and the temporary sheet is deleted once
' the items are read.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

#Region "Group"

    ''' <summary>
    ''' Clears the checklist and the select-all box first, so a failed load leaves no ledgers from
    ''' the previously chosen group.
    ''' </summary>
    Private Sub LoadLedgerGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Grpledger.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked
        Dim oCN As Object = Nothing
        Dim TempSheet As Object = Nothing
        Try

            Dim GroupList As String = Nothing
            Dim GroupListCondition As String = Nothing
            Dim GroupListPeriodic As String = Nothing
            GroupList = "$Name as [Name],$Parent as [Parent]"
            ' Wraps the selected parent in double quotes (Chr(34)), so choosing X yields $Parent
            ' ="X" And (...). A ledger whose balances are both zero or below is excluded.
            GroupListCondition = "$Parent =" & Chr(34) & Cbo_LoadGroup.SelectedItem.ToString() & Chr(34) & _
                " And ($_ThisYearBalance > 0 Or $OpeningBalance > 0)"
            GroupListPeriodic = "ListofAllLedgers"
            Dim oQT As QueryTable
            Dim oRS As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN follows
                ' the bitness of the running process, not of the OS.
                If IntPtr.Size = 4 Then '32 Bit System
                    oCN = CreateObject("ADODB.Connection")
                    oCN.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then '64bit system
                    oCN = CreateObject("ADODB.Connection")
                    oCN.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to connect ends the method here, before any sheet has been created,
                ' so there is nothing to clean up except the Excel settings.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Return
            End Try
            Dim fc As Integer = 1

            Try
                oRS = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is a client-side cursor; the Open arguments 1 and 3 request a
                ' keyset cursor with optimistic locking.
                oRS.CursorLocation = 3
                oRS.Open("Select " & GroupList & " from  " & GroupListPeriodic & " where " & GroupListCondition & "", oCN, 1, 3)
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' The connection is already open at this point, so it is closed before leaving.
                oCN.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub

            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active, and the following steps rely on that through
            ' ActiveSheet and Selection.
            TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet named Ledger already exists; the error is ignored and
                ' the default name is kept.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try
            oQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            oQT.Refresh()
            oCN.Close()
            oCN = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Dim rang As Object
                ' Selects the header row from A1 to the last filled cell on its right, so that $
                ' can be stripped from the returned field names.
                rang = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                rang.Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
             XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
             ReplaceFormat:=False)
                GroupList = "$Name as [Name],$Parent as [Parent]"

                ' Overwrites both headers with fixed names, whatever the stripping produced.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                rang = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                rang.Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' The clipboard text holds one cell per line. Removing quotes and trimming drops
                ' the trailing newline, so cells A and B give "A" + newline + "B", which splits
                ' into exactly two items.
                Dim text As String = Clipboard.GetText()
                Try
                    text = text.Replace(Chr(34), "").Trim()
                Catch ex As Exception
                End Try
                Dim lines As String() = text.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                If text = Nothing Then
                    ' The empty-result message is suppressed while the placeholder entry is
                    ' selected.
                    If Cbo_LoadGroup.SelectedItem.ToString() <> "--Please Select Parent Name--" Then
                        EndProgressBar()
                        MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    For Each Row As String In lines
                        Chk_Grpledger.Items.Add(Row)
                    Next
                End If
                TempSheet.Select()
                ' DisplayAlerts is off, so the temporary sheet is deleted without a confirmation
                ' prompt.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                ' The delete has its own Try, so a failed delete cannot replace the original error
                ' message shown below.
                Try
                    TempSheet.Delete()
                Catch
                End Try
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            EndProgressBar()
        Catch ex As Exception
            ' State 0 means closed, so the close is only attempted on a connection that is still
            ' open.
            If oCN IsNot Nothing AndAlso oCN.State <> 0 Then oCN.Close()
            EndProgressBar()
            If TempSheet IsNot Nothing Then TempSheet.Delete()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Runs after the outer Catch as well, so Excel's settings are restored there too.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

#End Region

End Class
