' Fills the ledger checklist with the ledgers under the group chosen in the combo box, read
' through an ADODB connection to an ODBC data source. The recordset is written into a temporary
' worksheet by a QueryTable. The name column is then copied to the clipboard, and each line of
' that text becomes one checklist item. Excel screen updating and alerts are turned off during the
' run and turned back on when it finishes or fails, and the temporary sheet is deleted afterwards.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Reflection
Imports System.Security.Cryptography

Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerGroup()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Clearing first stops ledgers from a previously chosen group from remaining, and the
        ' select-all box is unticked to match.
        Chk_Grpledger.Items.Clear()
        Chk_GrpSelectAll.CheckState = False
        Dim objConn As Object = Nothing
        Dim TempSheet As Object = Nothing
        Try

            Dim ListofAllLedgers As String = Nothing
            Dim Myquery As String = Nothing
            Dim FetchListofAllLedgers As String = Nothing
            ListofAllLedgers = "$Name as [Name],$Parent as [Parent]"
            ' Keeps ledgers whose parent is the selected group, quoted with Chr(34), and whose
            ' current-year or opening balance is positive. For example, group Cash-in-hand gives
            ' $Parent ="Cash-in-hand" And ($_ThisYearBalance > 0 Or $OpeningBalance > 0).
            Myquery = "$Parent =" + Chr(34) + Cbo_LoadGroup.SelectedItem.ToString + Chr(34) + " And ($_ThisYearBalance > 0 Or $OpeningBalance > 0)"
            FetchListofAllLedgers = "ListofAllLedgers"

            Dim objRS1 As Object = Nothing
            Const adOpenStatic As Integer = 3
            Const adLockOptimistic = 3

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the ODBC driver the process can load.
                If IntPtr.Size = 4 Then
                    '32-bit
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    '64-bit
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                objRS1 = CreateObject("ADODB.Recordset")
                objRS1.CursorLocation = adOpenStatic
                Call objRS1.Open("Select " + ListofAllLedgers + " from  " & FetchListofAllLedgers & " where " + Myquery + "", objConn, adOpenStatic, adLockOptimistic)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                objConn.Close()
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

            ' The added sheet becomes the active sheet. Renaming it is best effort, because Excel
            ' rejects a duplicate sheet name.
            TempSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Missing.Value, Missing.Value, Missing.Value, Missing.Value)
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledger"

            Catch ex As Exception

            End Try
            ' Binds the recordset to cell A1 of the active sheet, which is the temporary sheet.
            Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(objRS1, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' The refresh is synchronous, so the rows are on the sheet before they are read below.
            ' The connection is closed only after this point because the recordset depends on it.
            qt.Refresh(BackgroundQuery:=False)

            objConn.Close()
            objConn = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select

                ' Strips "$" only from the header row, which runs from A1 to the last contiguous
                ' cell on the right.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:= _
                 XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ListofAllLedgers = "$Name as [Name],$Parent as [Parent]"

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name" 'Replace Columns Name
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent" 'Replace Columns Name

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last contiguous filled cell, which is the Name
                ' column without its header.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select

                Globals.ThisAddIn.Application.Selection.Copy()

                Dim cb1 As String = Clipboard.GetText()
                Try
                    ' Removes quotes, and Trim drops the trailing line break. For example, "Cash"
                    ' CRLF "Bank" CRLF becomes two items instead of three, one of them empty.
                    cb1 = cb1.Replace("""", "").Trim()
                Catch ex As Exception

                End Try
                Dim rows As String() = cb1.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' In VB, a string compared with Nothing matches the empty string, so this branch
                ' means no ledgers came back. The message is skipped while the placeholder entry
                ' is selected.
                If cb1 = Nothing Then
                    If Cbo_LoadGroup.SelectedItem.ToString = "--Please Select Parent Name--" Then

                    Else
                        EndProgressBar()
                        MessageBox.Show("LedgerName not available under this GroupName, So please select another GroupName.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else

                    For Each row As String In rows
                        Chk_Grpledger.Items.Add(row)
                    Next

                End If

                ' Deletes the temporary sheet by selecting it first. Alerts are off, so Excel asks
                ' for no confirmation.
                TempSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()


                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception
                ' On a failure while reading, the temporary sheet is removed on a best-effort
                ' basis and the error text is shown.
                EndProgressBar()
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
            ' State 0 is the ADO closed state, so the connection is closed only if it is still
            ' open.
            If objConn IsNot Nothing AndAlso objConn.State <> 0 Then objConn.Close()
            EndProgressBar()
            If TempSheet IsNot Nothing Then TempSheet.Delete()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' Runs after either path through the outer Try, so Excel's display settings are restored
        ' even after an error.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
