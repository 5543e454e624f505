' Fills the Chk_Grpledger checked list with the names of ledgers whose parent is the group chosen
' in Cbo_LoadGroup and that have a positive this-year or opening balance. It opens an ADODB
' connection to an ODBC data source chosen by process bitness and runs a select into a recordset.
' It then loads the recordset into a query table on a temporary worksheet, copies the name column
' through the clipboard and splits it into lines. Excel screen updating and alerts stay off for
' the run and are switched back on at each exit, where EndProgressBar is also called.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data
Imports Microsoft.Win32
Imports PRISAREX_PF
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports PRISAREX_Tab.CustomTabControl
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic

Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A reload starts from an empty list with select-all cleared, so names from an earlier
        ' group never remain.
        Chk_Grpledger.Items.Clear()
        Chk_GrpSelectAll.CheckState = CheckState.Unchecked
        Try
            Dim Strfields As String = Nothing
            Dim condition As String = Nothing
            Dim Strtable As String = Nothing
            Strfields = "$Name as [Name],$Parent as [Parent]"
            ' Doubled quotes put a literal quote around the group name, so "Sundry Debtors" gives
            ' $Parent ="Sundry Debtors" And (...). A ledger passes if either balance is above
            ' zero.
            condition = "$Parent =""" & Cbo_LoadGroup.SelectedItem.ToString & """ And ($_ThisYearBalance > 0 Or $OpeningBalance > 0)"
            Strtable = "ListofAllLedgers"
            Dim cQueryTable As Excel.QueryTable
            Dim cConnection As Object = Nothing
            Dim cRecordset As Object = Nothing
            Dim iStartRow As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the ODBC driver the process can load.
                If IntPtr.Size = 4 Then
                    cConnection = CreateObject("ADODB.Connection")
                    cConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cConnection = CreateObject("ADODB.Connection")
                    cConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch EX As Exception
                ' Exit Sub skips the restore at the end of the method, so this path restores the
                ' Excel settings itself.
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            iStartRow = 1
            Try
                cRecordset = CreateObject("ADODB.Recordset")
                ' ADO constants: 3 is a client-side cursor, and the Open arguments 1 and 3 are a
                ' keyset cursor with optimistic locking.
                cRecordset.CursorLocation = 3
                cRecordset.Open("Select " & Strfields & " from  " & Strtable & " where " & condition & "", cConnection, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch EX As Exception
                ' The method leaves before the normal close further down, so the open connection
                ' is closed here.
                cConnection.Close()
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
            ' The new sheet becomes active, so every ActiveSheet below refers to it. TempSheet
            ' keeps the reference so the sheet can be deleted afterwards. Renaming fails if a
            ' "Ledger" sheet already exists; that error is ignored and Excel's default name is
            ' kept.
            Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"
            Catch ex As Exception
            End Try
            ' Refresh writes the recordset into the sheet from A1, with a header row first.
            cQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            cQueryTable.Refresh()
            cConnection.Close()
            cConnection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Strfields = "$Name as [Name],$Parent as [Parent]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' The selection runs from A2 down to the last contiguous filled cell in column A,
                ' so the header is left out.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim tranText As String = Clipboard.GetText()
                Try
                    ' Trim drops the trailing line break that Copy adds, so "A\r\nB\r\n" splits
                    ' into {"A","B"} with no empty last item.
                    tranText = tranText.Replace(ControlChars.Quote, "").Trim()
                Catch ex As Exception
                End Try
                Dim DsLedger As String() = tranText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' In VB, an empty string equals Nothing, so no copied names leads here. The
                ' placeholder item is skipped without a message.
                If tranText = Nothing Then
                    If Cbo_LoadGroup.SelectedItem.ToString = "--Please Select Parent Name--" Then
                    Else
                        EndProgressBar()
                        MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                Else
                    For Each str As String In DsLedger
                        Chk_Grpledger.Items.Add(str)
                    Next
                End If
                ' Only the temporary sheet is selected, so only it is deleted. Alerts being off
                ' suppresses Excel's delete confirmation.
                TempSheet.Select()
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
        ' This also restores the settings after the outer Catch.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
